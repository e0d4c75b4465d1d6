namespace NW8000DatabaseMigrationUtility
{
    using System;
    using System.IO;
    using NW8000DatabaseMigrationUtility.TORRIDOR_Conversion;

    /// <summary>
    /// Front end of the migration utility: converts the NETWORK 8000 database named on the command line.
    /// </summary>
    internal static class Program
    {
        private static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.WriteLine("usage: NW8000DatabaseMigrationUtility <NETWORK 8000 database file>");
                return 2;
            }

            string input = Path.GetFullPath(args[0]);
            string folder = Path.GetDirectoryName(input);
            if (!Directory.Exists(folder))
            {
                // report.txt goes beside the input, so without its folder there is nowhere to log.
                Console.WriteLine("Missing file.");
                return 1;
            }

            NW8000Process.CreateTheReportFile(input);
            bool result = new NW8000Process().MigrateTheFile(input);
            NW8000Process.CloseReportFile();

            string name = Path.GetFileNameWithoutExtension(input);
            Console.WriteLine(result
                ? "Migration done. Results in " + folder + ": report.txt, " + name + "Summary.htm, " + name + ".zip"
                : "Migration failed; see " + Path.Combine(folder, "report.txt"));
            return result ? 0 : 1;
        }
    }
}
