/*
 * Compares two CSV files line by line: a functional copy of the database and the converted output,
 * both read from fixed paths. Lines that differ are split into comma-separated elements and
 * compared one by one. Each mismatch gets its own message box, and a final box reports whether any
 * mismatch was found. Elements where the output contains "ES_02001" or "FSG" are accepted as
 * intended conversions. WriteAllText is a separate helper that creates a file and writes text to
 * it.
 */
#pragma warning disable IDE0162

using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Transmutt.My;
using System.IO;
using System.Linq;
using System.Data;
using System.Text;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.FileIO;
using ProjectData = Microsoft.VisualBasic.CompilerServices.ProjectData;

namespace Transmutt
{
    internal sealed class ValidDBLoadVerification
    {
        /// <summary>
        /// Hold the full text of the two CSVs; only pushed sets and reads them.
        /// </summary>
        private static string file1, file2;

        public static void WriteAllText(string location, string text)
        {
            FileStream fs;
            // File.Create replaces any existing file. If it fails, a message is shown, both forms
            // are closed, fs stays null and nothing is written.
            try
            {
                fs = File.Create(location);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox("Cannot write to file: " + location, MsgBoxStyle.OkOnly, null);
                My.MyProject.Forms.Form2.Close();
                My.MyProject.Forms.Form1.Close();
                fs = null;
                ProjectData.ClearProjectError();
            }
            if (fs == null)
                return;
            byte[] info = new UTF8Encoding(true).GetBytes(text);
            fs.Write(info, 0, info.Length);
            fs.Close();
        }

        public static void pushed()
        {
            // when this is pushed, it compares the functional copy of the database
            // with the converted output, line by line.
            file1 = My.MyProject.Computer.FileSystem.ReadAllText("C:\\Users\\Public\\Wonderware\\CS8 ModernApp Conversion\\DB - Copy.csv");
            file2 = My.MyProject.Computer.FileSystem.ReadAllText("C:\\Users\\Public\\Wonderware\\CS8 ModernApp Conversion\\DB - output.csv");

            // Splitting on '\r' alone leaves each following line starting with '\n'. Both files
            // are split the same way, so the lines still pair up.
            string[] file1Array = file1.Split('\r');
            string[] file2Array = file2.Split('\r');

            // The line count comes from the copy only, so extra lines at the end of the output are
            // never checked.
            int endOfFile = file1Array.Length;

            bool flag = false;
            int k;
            // Starting at 1 skips the header line. Stopping at Length-2 skips the last line, which
            // is empty when the file ends with a newline. If the output has fewer lines, the
            // missing lines are compared as empty.
            for (k = 1; endOfFile > checked(k + 1); k++)
            {
                string line1 = file1Array[k];
                string line2 = k < file2Array.Length ? file2Array[k] : string.Empty;
                // The |= keeps flag true once any line has a mismatch.
                if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(line1, line2, false) != 0) flag |= Conversions.ToBoolean(compareLineElements(line1, line2, k));
            }

            if (flag)
                Interaction.MsgBox("resolve thy errors.", MsgBoxStyle.OkOnly);
            else
            {
                Interaction.MsgBox("These files are comparable (i.e. identical except on parts that have been intentionally converted)", MsgBoxStyle.OkOnly);
            }
        }

        private static object compareLineElements(string line1, string line2, int linenum)
        {
            string[] file1Elements = line1.Split(',');
            string[] file2Elements = line2.Split(',');

            int endOfLine = file1Elements.Length;

            bool flag = false;

            int k;
            // Checks only the inner elements. With 5 elements, k runs 1, 2, 3, so the first and
            // last columns are skipped.
            for (k = 1; endOfLine > (k + 1); k++)
            {
                string element1 = file1Elements[k];
                string element2 = k < file2Elements.Length ? file2Elements[k] : string.Empty;

                if ((Operators.CompareString(element1, element2, false) != 0) & !element2.Contains("ES_02001") & (!element2.Contains("FSG")))
                {
                    // k+1 turns the zero-based index into a one-based column number.
                    Interaction.MsgBox("Discrepancy is value: " + Conversions.ToString(checked(k + 1)) + " on line: " + Conversions.ToString(linenum) + "\r\n\r\nFunctional Copy says: " + element1 + "\r\n\r\nNonfunctional output says: " + element2, MsgBoxStyle.OkOnly, null);
                    flag = true;
                }
            }
            return flag;
        }
    }
}
#pragma warning restore IDE0162
