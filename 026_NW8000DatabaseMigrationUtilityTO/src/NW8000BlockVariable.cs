using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// The block table schema and the NETWORK 8000 to StruxureWare name maps, read from the
    /// block template (NW8TOTPL.CSV) that NW8000BlockDefine hands in.
    /// Template columns by position: [0] NW8 block type, [1] target type or "*", [2] attribute
    /// or "TAB", [3] sentence, [4] VType, [5] binary format, [6] default string, [7] default
    /// value, [8] units flag, [9] StruxureWare name, [10] description, [11] folder.
    /// </summary>
    public static class NW8000BlockVariable
    {
        /// <summary>
        /// Gets or sets the block template, one table per NW8 block type.
        /// </summary>
        internal static Collection<DataTable> Template { get; set; } = new Collection<DataTable>();

        /// <summary>
        /// Replaces the characters the new system does not take in names.
        /// </summary>
        public static string NW8CheckBadCharacter(string name)
        {
            return name.Replace('<', 'l').Replace('>', 'g').Replace('=', 'e').Replace('~', 't').Replace('*', '_');
        }

        /// <summary>
        /// Adds the columns of a block table, in the order the tables are copied by position.
        /// </summary>
        public static void SetColumnLabels(DataTable table)
        {
            string[] text = { "NW8Name", "NW8Type", "NW8Value", "NSPName", "NSPType", "NSPAttribName", "NSPAbbrev", "VType", "StrValue" };
            foreach (string name in text)
            {
                table.Columns.Add(name, typeof(string));
            }

            table.Columns.Add("IntValue", typeof(int));
            table.Columns.Add("StrUnits", typeof(string));
            table.Columns.Add("IntUnits", typeof(int));
            table.Columns.Add("DefStrVal", typeof(string));
            table.Columns.Add("DefValue", typeof(int));
            table.Columns.Add("Folder", typeof(string));
            foreach (string name in new[] { "Migrate", "Schedule", "Converted", "Issues", "UseXML", "Override" })
            {
                table.Columns.Add(name, typeof(bool)).DefaultValue = false;
            }

            table.Columns.Add("IssueNumber", typeof(int));
            table.Columns.Add("Results1", typeof(string));
            table.Columns.Add("Results2", typeof(string));
            table.Columns.Add("Results3", typeof(string));
        }

        /// <summary>
        /// Returns the template rows of one NW8 block type.
        /// </summary>
        public static DataRow[] GetConversionDefine(string blockType)
        {
            DataTable table = FindTheBaseTable(null, new[] { blockType });
            DataRow[] rows = new DataRow[table == null ? 0 : table.Rows.Count];
            table?.Rows.CopyTo(rows, 0);
            return rows;
        }

        /// <summary>
        /// Returns the template rows, of any block type, whose target type is keys[0] (and
        /// whose attribute is keys[1], when given).
        /// </summary>
        public static DataRow[] GetConversionTable(string[] keys)
        {
            Collection<DataRow> rows = new Collection<DataRow>();
            foreach (DataTable table in Template)
            {
                foreach (DataRow row in table.Rows)
                {
                    if (string.Compare(Field(row, 1), keys[0], true, CultureInfo.InvariantCulture) == 0
                        && (keys.Length < 2 || string.IsNullOrEmpty(keys[1]) || Field(row, 2) == keys[1]))
                    {
                        rows.Add(row);
                    }
                }
            }

            DataRow[] result = new DataRow[rows.Count];
            rows.CopyTo(result, 0);
            return result;
        }

        /// <summary>
        /// Returns the template table of the block type in address[0], or null.
        /// </summary>
        public static DataTable FindTheBaseTable(Collection<DataTable> template, string[] address)
        {
            foreach (DataTable table in template ?? Template)
            {
                if (table != null && table.Rows.Count > 0 && Field(table.Rows[0], 0) == address[0])
                {
                    return table;
                }
            }

            return null;
        }

        /// <summary>
        /// Maps a NW8 block type to its StruxureWare type; index picks among the target types
        /// the template gives that block (e.g. SLECT: 0 SlectAv, 1 SlectDv).
        /// </summary>
        public static string NW8TypeToNsp(string blockType, int index)
        {
            Collection<string> targets = new Collection<string>();
            foreach (DataRow row in GetConversionDefine(blockType))
            {
                string target = Field(row, 1);
                if (target.Length > 0 && target != "*" && target != "New" && !targets.Contains(target))
                {
                    targets.Add(target);
                }
            }

            return targets.Count == 0 ? blockType : targets[index < targets.Count ? index : 0];
        }

        /// <summary>
        /// Maps a NW8 attribute to its StruxureWare name.
        /// </summary>
        public static string NW8AttribToNsp(string attribute)
        {
            return MapAttribute(attribute, false);
        }

        /// <summary>
        /// Maps a NW8 output attribute to its StruxureWare name.
        /// </summary>
        public static string NW8OutputToNsp(string attribute)
        {
            return MapAttribute(attribute, true);
        }

        /// <summary>
        /// Maps a NW8 attribute sentence to the StruxureWare display name.
        /// </summary>
        public static string NW8SentenceToNsp(string sentence)
        {
            return sentence.Trim("\0 ".ToCharArray());
        }

        private static string MapAttribute(string attribute, bool output)
        {
            string name = attribute.Trim("\0 ".ToCharArray());
            foreach (DataTable table in Template)
            {
                foreach (DataRow row in table.Rows)
                {
                    if (Field(row, 2) == name && Field(row, 9).Length > 0
                        && (!output || Field(row, 4).StartsWith("OUT", StringComparison.OrdinalIgnoreCase)))
                    {
                        return Field(row, 9);
                    }
                }
            }

            return output ? MapAttribute(name, false) : name;
        }

        /// <summary>
        /// Returns a template field without its NUL and space padding.
        /// </summary>
        internal static string Field(DataRow row, int column)
        {
            return column < row.Table.Columns.Count ? string.Format("{0}", row[column]).Trim("\0 ".ToCharArray()) : string.Empty;
        }
    }
}
