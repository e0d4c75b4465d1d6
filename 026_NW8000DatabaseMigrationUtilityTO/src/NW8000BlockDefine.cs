using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;
using System.Text;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// Parses the program blocks of a NETWORK 8000 database into one DataTable a block, named
    /// "TYPE:Name", and runs the converters that work on the parsed blocks.
    /// Block record (a chain from the header's block start, like the other chains of the file):
    /// bytes 0-4 block bookkeeping (not read), 5-8 int32 address of the next block (0, or any
    /// address not after this block, ends the chain), 9-14 block type, 15-23 block name (ASCII,
    /// NUL padded; the same 6 + 9 fields as a VEO entry), then one value for each template row of that type, in template order, coded
    /// by the row's format: I int16, L int32, W uint16 (times, dates, day bits), B byte,
    /// S byte state (0 Off, else On), U byte units (0-31 analog, 32-63 digital unit + 32),
    /// Cn n characters, R a 21-byte reference (type 6, name 9, attribute 6); "-" takes no bytes.
    /// </summary>
    public class NW8000BlockDefine
    {
        private static readonly string[] ScheduleTypes = { "WEEK", "DAILY", "CALEN", "HOLI", "OSS" };

        private Collection<DataTable> units;

        /// <summary>
        /// Initializes a new instance of the <see cref="NW8000BlockDefine"/> class.
        /// </summary>
        /// <param name="template">The block template read from NW8TOTPL.CSV.</param>
        public NW8000BlockDefine(Collection<DataTable> template)
        {
            NW8000BlockVariable.Template = template;
        }

        /// <summary>
        /// Parses every block of the database and converts schedules, polls, trends and SGRP2 blocks.
        /// </summary>
        /// <returns>The block tables.</returns>
        public Collection<DataTable> DefineBlocks(byte[] data, int start, Collection<DataTable> systemUnits, NW8000HeaderInformation header)
        {
            Collection<DataTable> blocks = new Collection<DataTable>();
            this.units = systemUnits;
            // Blocks follow each other in the file, so a pointer that does not lead forward ends the chain.
            for (int address = start, last = 0; address > last && address + 24 <= data.Length; last = address, address = BitConverter.ToInt32(data, address + 5))
            {
                blocks.Add(this.DefineBlock(data, address));
            }

            header.GetBlockCount = blocks.Count;
            if (blocks.Count == 0)
            {
                return blocks;
            }

            NW8000Schedules.MySchedules = new Collection<NW8000Schedules>();
            NW8000Schedules.InSchedules = new Collection<DataTable>();
            NW8000Schedules.NW8000SchedulesLoad(blocks);
            NW8000Schedules.CreateConversionObjects(blocks);
            NW8000Process.Poll.CreateConversionObjects(blocks);
            new NW8000CreateConversionTrends(blocks).ConvertAllTrends();
            for (int i = 0; i < blocks.Count; i++)
            {
                if (blocks[i].TableName.StartsWith("SGRP2:", StringComparison.Ordinal))
                {
                    blocks[i] = new NW8000SGroup2().CreateConversionSGrp2(blocks[i]);
                }
            }

            // Objects the converters made take the folder of their block type. Each table is
            // then replaced by a fresh copy whose first Select is unfiltered: Mono's Select()
            // returns the rows in the order of the first index a filtered Select built.
            for (int i = 0; i < blocks.Count; i++)
            {
                DataTable block = blocks[i];
                DataTable define = NW8000BlockVariable.FindTheBaseTable(null, new[] { string.Format("{0}", block.Rows[0]["NW8Type"]) });
                if (DBNull.Value.Equals(block.Rows[0]["Folder"]) && define != null)
                {
                    block.Rows[0]["Folder"] = NW8000BlockVariable.Field(define.Rows[0], 11);
                }

                blocks[i] = block.Copy();
                blocks[i].Select();
            }

            return blocks;
        }

        private DataTable DefineBlock(byte[] data, int address)
        {
            string type = Text(data, address + 9, 6);
            string name = Text(data, address + 15, 9);
            DataTable block = new DataTable(type + ":" + name) { Locale = CultureInfo.CurrentCulture };
            NW8000BlockVariable.SetColumnLabels(block);
            DataRow[] define = NW8000BlockVariable.GetConversionDefine(type);
            string nspType = NW8000BlockVariable.NW8TypeToNsp(type, 0);

            DataRow top = block.NewRow();
            top["NW8Type"] = type;
            top["NW8Name"] = name;
            top["NW8Value"] = top["StrValue"] = string.Empty;
            top["NSPType"] = nspType;
            top["NSPName"] = NW8000BlockVariable.NW8CheckBadCharacter(name);
            top["IntValue"] = top["IntUnits"] = -1;
            top["StrUnits"] = top["VType"] = top["NSPAbbrev"] = top["DefStrVal"] = string.Empty;
            top["Schedule"] = Array.IndexOf(ScheduleTypes, type) >= 0;
            if (define.Length > 0)
            {
                top["NSPAttribName"] = NW8000BlockVariable.Field(define[0], 10);
                top["Folder"] = NW8000BlockVariable.Field(define[0], 11);
                top["Migrate"] = true;
                top["Results1"] = block.TableName + " - Migrated as:";
                top["Results2"] = nspType + ":" + top["NSPName"];
            }
            else
            {
                top["Issues"] = true;
                top["IssueNumber"] = Messages.Issues.NOT_SUPPORTED;
                top["Results1"] = block.TableName + " Was not migrated";
                top["Results2"] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.NOT_SUPPORTED);
            }

            block.Rows.Add(top);
            int pointer = address + 24;
            int blockUnits = -1;
            string blockUnitText = string.Empty;
            Collection<DataRow> unitRows = new Collection<DataRow>();
            foreach (DataRow def in define)
            {
                DataRow row = block.NewRow();
                string attribute = NW8000BlockVariable.Field(def, 2);
                string target = NW8000BlockVariable.Field(def, 1);
                row["NW8Type"] = type;
                row["NW8Name"] = attribute;
                row["NSPType"] = nspType;
                row["Folder"] = top["Folder"];
                row["Migrate"] = target == "*" || target == nspType || attribute == "TAB";
                if (attribute == "TAB")
                {
                    row["NSPName"] = row["StrValue"] = row["NSPAbbrev"] = NW8000BlockVariable.Field(def, 9);
                    row["NW8Value"] = row["NSPAttribName"] = row["VType"] = row["DefStrVal"] = string.Empty;
                    row["IntValue"] = row["IntUnits"] = -1;
                    block.Rows.Add(row);
                    continue;
                }

                string vtype = NW8000BlockVariable.Field(def, 4);
                row["VType"] = vtype;
                row["NSPAttribName"] = NW8000BlockVariable.NW8SentenceToNsp(NW8000BlockVariable.Field(def, 3));
                row["NSPName"] = row["NSPAbbrev"] = vtype.StartsWith("OUT", StringComparison.OrdinalIgnoreCase)
                    ? NW8000BlockVariable.NW8OutputToNsp(attribute) : NW8000BlockVariable.NW8AttribToNsp(attribute);
                row["DefStrVal"] = NW8000BlockVariable.Field(def, 6);
                int defValue;
                row["DefValue"] = int.TryParse(NW8000BlockVariable.Field(def, 7), out defValue) ? defValue : -1;
                pointer = this.ReadValue(data, pointer, NW8000BlockVariable.Field(def, 5), row);
                if (NW8000BlockVariable.Field(def, 5) == "U")
                {
                    blockUnits = (int)row["IntValue"];
                    blockUnitText = (string)row["StrValue"];
                    if (blockUnits < 0)
                    {
                        row["Issues"] = top["Issues"] = true;
                        row["IssueNumber"] = Messages.Issues.BAD_UNITS;
                        row["Results1"] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.BAD_UNITS);
                    }
                }

                bool link = ((string)row["StrValue"]).Contains(":") || (string)row["StrValue"] == "NA";
                row["Override"] = !link;
                row["UseXML"] = !vtype.StartsWith("OUT", StringComparison.OrdinalIgnoreCase);
                row["IntUnits"] = -1;
                row["StrUnits"] = string.Empty;
                if (NW8000BlockVariable.Field(def, 8) == "Y")
                {
                    unitRows.Add(row);
                }

                block.Rows.Add(row);
            }

            // Rows marked for units take the block's units, which may come after them.
            foreach (DataRow row in unitRows)
            {
                row["IntUnits"] = blockUnits;
                row["StrUnits"] = blockUnitText;
            }

            block.AcceptChanges();
            block.Select();
            return block;
        }

        private int ReadValue(byte[] data, int pointer, string format, DataRow row)
        {
            int value = -1;
            string text = null;
            switch (format.Length > 0 ? format[0] : '-')
            {
                case 'I':
                    value = BitConverter.ToInt16(data, pointer);
                    pointer += 2;
                    break;
                case 'W':
                    value = BitConverter.ToUInt16(data, pointer);
                    pointer += 2;
                    break;
                case 'L':
                    value = BitConverter.ToInt32(data, pointer);
                    pointer += 4;
                    break;
                case 'B':
                    value = data[pointer++];
                    break;
                case 'S':
                    text = data[pointer++] == 0 ? "Off" : "On";
                    break;
                case 'U':
                    value = data[pointer++];
                    text = this.UnitText(value);
                    value = text == null ? -1 : value;
                    break;
                case 'C':
                    int length = int.Parse(format.Substring(1), CultureInfo.InvariantCulture);
                    text = Text(data, pointer, length);
                    pointer += length;
                    break;
                case 'R':
                    string refType = Text(data, pointer, 6);
                    string refName = Text(data, pointer + 6, 9);
                    string refAttrib = Text(data, pointer + 15, 6);
                    pointer += 21;
                    text = refType.Length == 0 ? "NA" : string.Format("{0}:{1}/{2}", refType, refName, refAttrib);
                    row["NW8Value"] = refType.Length == 0 ? "NA" : string.Format("{0}:{1}:{2}", refType, refName, refAttrib);
                    break;
            }

            row["IntValue"] = value;
            row["StrValue"] = text ?? (value == -1 ? string.Empty : value.ToString(CultureInfo.InvariantCulture));
            if (DBNull.Value.Equals(row["NW8Value"]))
            {
                row["NW8Value"] = row["StrValue"];
            }

            return pointer;
        }

        private string UnitText(int code)
        {
            if (code < 32)
            {
                return (string)this.units[0].Rows[code]["Units"];
            }

            if (code < 64)
            {
                DataRow digital = this.units[1].Rows[code - 32];
                return digital["Units1"] + "/" + digital["Units2"];
            }

            return null;
        }

        private static string Text(byte[] data, int offset, int length)
        {
            return Encoding.ASCII.GetString(data, offset, length).Trim("\0 ".ToCharArray());
        }
    }
}
