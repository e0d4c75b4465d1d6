using System;
using System.Collections.Generic;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.FileIO;
using System.Reflection;
using ProjectData = Microsoft.VisualBasic.CompilerServices.ProjectData;

namespace Transmutt
{
    internal sealed class StringAndLookup
    {
        private static string[][] refTable;
        private static string refPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().CodeBase).Remove(0, 6) + @"\refTable.csv";

        // sets where the refTable can be found for making all substitutions.
        public static void updaterefPath(string str)
        {
            refPath = str;
        }

        // refTable best file type is CSV
        // inside we have the following format types:
        // [ TOPIC; item, item, item, item ...]
        // [ item, value, value, value, ...]
        // [ ...]
        // [ TOPIC2; item, item, item, item ...]
        // [ item, value, value, value, ...]
        // [ ...]
        // [ TOPIC3; item, item, item, item ...]
        // [ item, value, value, value, ...]
        // [ ...]
        // TOPICS are referenced by look*(in the code below) should use their own look functions. 

        public static void setRef()
        {
            string thisRef = My.MyProject.Computer.FileSystem.ReadAllText(refPath);
            // Rows are split on CRLF and cells on commas, so a cell value may not contain a comma.
            refTable = (string[][])Module1.stringTo2d(thisRef, "\r\n", ",");
        }

        // this subroutine accesses the refTable and overwrites a passed in string reference with values from that table. 
        public static void changeString(ref string str, string extraName)
        {
            // it breaks the string into an object which is a string[] chunk.
            object breakStr1 = breakStr(str);

            // it must then change the contents of that object into a string (via CType())
            // inside the transform function is where the look* functions are meant to transform
            // each part of the original string into a thing that the new database will respond to
            // for the signal to move from python to the new processfactory.
            str = Conversions.ToString(transform((string[])breakStr1, extraName));
        }

        /// <summary>
        /// reorders larm from: 'name_system(int)_somename.ValueDisp;80.IntDO.202.110.10'
        ///           to: 'LCM_00{system}.SYSID_{system}_{subsystem}_{system}-LARM_0000_....'
        /// </summary>
        /// <param name="str">input and output original string</param>
        public static void changeLarm(ref string str)
        {
            // it needs to get SYSTM.NAME of a value like 'name_system_somename.ValueDisp;80.IntDO.202.110.10'
            int start = str.IndexOf("_");

            // move to the 2nd underscore
            int end1 = str.IndexOf("_", start + 1) + 1;

            // how much to cut
            int end = end1 - start;

            // Takes from the first underscore through the second one inclusive, e.g. "name_12_x"
            // gives "_12_". Without a second underscore IndexOf returns -1, end1 becomes 0 and the
            // negative length throws.
            string strLarm = str.Substring(start, end);
            // strLarm = "_system(int)_"

            // move out the <system> portion as Lcm:
            string strLcm = strLarm.Replace("_", ".");

            // reset;
            start = str.IndexOf("!");
            // Both indexes are taken before the replacements below, so they refer to the string as
            // it was when read; the Remove relies on '!' coming before the first underscore.
            end1 = str.IndexOf("_");

            // redo:
            str = str.Replace(strLarm, strLcm);
            // If the string has no '!', start is -1 and Remove throws.
            str = str.Remove(start, end1 - start);
            str = str.Insert(start, ".LCM_00");

            // change all ':'s into '.'s and drop the quotes
            str = str.Replace(":", ".").Replace("\"", "");

            // one of the changes:
            str = str.Replace("TORRIDOR", "TORRIDOR_");
            // This must run after the ':' to '.' replacement, otherwise the "E:0" it produces
            // would also become "E.0".
            str = str.Replace("NETWORK8000|NET", "E:0");

            // the change from larm to poi: ../
            str = str.Replace("!", ".");
            // This runs after '!' becomes '.', so only "_DV" sequences left after that replacement
            // are removed.
            str = str.Replace("_DV", "");

            // add to make us know what figure can be passed to py trend.
            str += ";alarmingalarm";
        }

        // takes the first 13 characters of the address, turns them into a gate name and appends the passed in value.
        public static object changeGate(string str, string appendVal)
        {
            // The input must be at least 13 characters long, or Substring throws.
            str = str.Substring(0, 13).Replace("E:", "NET");
            str = str.Replace("_", "").Replace(".", "").Replace("\"", "");
            // Remove(3, 1) drops the fourth character of the cleaned string, which must still hold
            // at least four characters.
            return str.Remove(3, 1) + appendVal;
        }

        // sneak a csv alteration here
        private static object transform(string[] phrases, string extraName)
        {
            // Every lookup runs before the writable check, so a missing refTable entry still shows
            // its message box even when the result below is discarded.
            string attribute = Conversions.ToString(look1(phrases[0]));
            string torridor = Conversions.ToString(lookTORRIDOR(phrases[1]));
            string lcm = Conversions.ToString(lookLCM(phrases[2]));
            string blockType = Conversions.ToString(lookBlockType(phrases[3]));
            string blockName = Conversions.ToString(lookBlockName(phrases[4]));
            string attr = Conversions.ToString(lookAttribute(phrases[5]));
            string appendage = "\"";
            // Non-short-circuit '|' evaluates every test; extraName must not be null.
            if (attr.Contains("AInpVal") | attr.Contains("DInpVal") | extraName.Contains("LCN_AHU_DASP_") | extraName.Contains("LCN_SSC_CW_BRAYVLVCMD"))
            {
                // Writable points are logged to the file and replaced with an interface path
                // instead of the built address.
                return transform_record_writables(phrases, extraName);
            }

            // The attribute and torridor results are not part of this address; the opening quote,
            // followed by lcm, comes first.
            appendage = appendage + lcm + blockType + blockName + attr;

            return appendage;
        }
        private static object transform_record_writables(string[] phrases, string extraName)
        {

            string theReturn = "NETWORK 8000 Interface/From Interface/" + extraName.Replace("\"", "") + "/Value";
            // AppendText opens the log for each point, so entries keep building up across runs
            // until the file is removed.
            using (StreamWriter textFile = File.AppendText(My.MyProject.Forms.Form1.path))
            {
                // Rejoining the parts with '.' only rebuilds the original text when the first five
                // parts were split on '.'; changeGate uses its first 13 characters.
                textFile.WriteLine(changeGate(String.Join(".", phrases), "") + "" + theReturn + "/" + phrases[3] + "/" + phrases[4] + "/" + phrases[5] + "");
            }
            return theReturn;
        }

        // changes bit 1 (value disaplay) ==> python value
        private static object look1(string str)
        {
            return "";
        }

        // changes BCM (0B)==> python string (poi) and begins to establish an address
        private static object lookTORRIDOR(string str)
        {
            return "\"ES_02001_1 Example Road/Servers" + searchRef(str, ":TORRIDORNumber") + "/";
        }

        // changes remainder of the address (0B)==> python string (poi)
        private static object lookLCM(string str)
        {
            return "NETWORK 8000 Interface";
        }

        // changes block type from 0B
        private static object lookBlockType(string str)
        {
            return searchRef(str, ":BlockType");
        }

        // reorders previous address structure to new address structure
        private static object lookBlockName(string str)
        {
            return ":" + str.Replace("_", "-").Replace("!", "b").Replace("/", "b");
        }

        // changes attribute from 0B ==> python attribute
        private static object lookAttribute(string str)
        {
            if (str.Contains("ACTDA"))
                return "/ACTDA";
            return searchRef(str.Replace("\"", ""), ":Attribute") + "\"";
        }


        // searchRef looks into the dynamically created refTable to evaluate some translation that was done in setRef. It returns the refTable's translation into something the
        // project data can read. Normally, these are used in the look* subroutines which are constant string translations (AIN => Analog Input)
        // inside, the lookup gets compared and aggregated into an "itemName" which will also be an index for the value from the refTable to mirror its location in the DB.
        private static object searchRef(string lookup, string topic)
        {
            // findRow(0, "<TOPIC ITEM NAMES IN VERBOSE EXCEL SCAN TABLE>")
            int row;
            // Each topic takes three rows: the topic row, then its item-name row at row+1, then
            // its value row at row+2.
            row = Conversions.ToInteger(Module1.findRow(ref refTable, topic, 0));

            // findItemName[<row of data within that topic>(lookups ie "HHgcm_2001"), <the value of that data(DB say AHU_1-HHgcm_2001)>]
            int val = Conversions.ToInteger(Module1.findItemName(ref refTable[checked(row + 1)], lookup));

            object found;
            try
            {
                // An index past the value row throws, and that failure is caught and reported
                // below.
                found = refTable[checked(row + 2)][val];
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(Conversions.ToString(checked(row + 1)) + " " + Conversions.ToString(val) + " looking for " + lookup + " under topic: " + topic + "\r\nThis value is probably not in refTable and will be marked as \"FIXME\"", MsgBoxStyle.OkOnly, null);
                ProjectData.ClearProjectError();
                found = "\"FIXME\"";
            }

            return found;
        }

        // breaks a montoring system translation (0B) into a list of predictable parts
        // [ (.), (.), (.), (.), (;), (rest)]
        private static object breakStr(string str)
        {
            string[] parts = new string[6];
            int part = 0;
            int separator = 0;
            int start = 0;
            checked
            {
                // Every '.' before the ';' starts a new slot. The array holds six parts, so more
                // than four dots overflows it.
                while (start < str.Length && separator > -1)
                {
                    separator = str.IndexOf('.', start);
                    if (separator == -1 || (str.IndexOf(';', start) != -1 && separator > str.IndexOf(';', start)))
                    {
                        break;
                    }

                    parts[part] = str.Substring(start, separator - start);
                    part = checked(part + 1);
                    start = checked(separator + 1);
                }
                separator = str.IndexOf(';', start);
                // With no ';' left, IndexOf returns -1 and Substring throws.
                parts[part] = str.Substring(start, separator - start);
                start = checked(separator + 1);
                part = checked(part + 1);
                parts[part] = str.Substring(start);
                return parts;
            }
        }

        public static void checkExtension(string filename, string ext)
        {
            // Assumes a 4-character extension such as ".csv", and a name at least 4 characters
            // long.
            string fileType = filename.Remove(0, checked(filename.Length - 4));
            // The comparison is case-sensitive, with an upper-cased second try so that "x.CSV"
            // matches an ext of ".CSV".
            if ((Microsoft.VisualBasic.CompilerServices.Operators.CompareString(fileType, ext, false) == 0) | (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(fileType.ToUpper(), ext, false) == 0))
            {
                return;
            }
        }
    }
}
