/*
 * Builds NETWORK 8000 databases with Nw8Database and runs them through the migration. It then
 * checks report.txt, the files written next to the database, and the HTML and XML entries of the
 * output zip. The process keeps its report file in static state, so each run opens it with
 * CreateTheReportFile, migrates, and closes it before the text is read. A valid site ends with an
 * empty report.txt and a zip; an invalid one ends with a single message line and no zip. The last
 * test checks that a second run in the same process does not carry over the first run's schedules.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text.RegularExpressions;
using NW8000DatabaseMigrationUtility.TORRIDOR_Conversion;
using Xunit;

public class MigrationTests {
    /// <summary>Runs the conversion as the program does and returns report.txt.</summary>
    static string Migrate(string path, out bool result) {
        NW8000Process.CreateTheReportFile(path);
        result = new NW8000Process().MigrateTheFile(path);
        NW8000Process.CloseReportFile();
        // report.txt is written in the database's folder, next to the zip.
        return File.ReadAllText(Path.Combine(Path.GetDirectoryName(path), "report.txt"));
    }

    /// <summary>Migrates the database and returns one report of the zip as plain text.</summary>
    static string Report(Nw8Database db, string name) {
        string path = db.Save();
        string log = Migrate(path, out bool result);
        // The report text is the assertion message, so a failed migration shows its reason.
        Assert.True(result, log);
        // The zip takes the database's name with a .zip extension.
        using (var zip = ZipFile.OpenRead(Path.ChangeExtension(path, ".zip")))
            return Entry(zip, "SITE" + name);
    }

    static string Entry(ZipArchive zip, string name) {
        using (var reader = new StreamReader(zip.GetEntry(name).Open())) {
            // Tags become spaces, then &nbsp; and runs of whitespace collapse to one space. For
            // example, "<td>Total</td><td>Blocks</td>" becomes " Total Blocks ", so assertions can
            // match cells as words separated by single spaces.
            string text = Regex.Replace(reader.ReadToEnd(), "<[^>]+>", " ");
            return Regex.Replace(text.Replace("&nbsp;", " "), @"\s+", " ");
        }
    }

    /// <summary>
    /// Ten blocks, one of each kind the tests look at. onHour sets the WEEK block's on time, packed
    /// by Nw8Database.Time as hour × 2048 + minute × 32, so 7:00 is 14336.
    /// </summary>
    static Nw8Database Site(int onHour = 7) {
        return new Nw8Database()
            .Block("AI", "OAT").I(5).B(0).B(1)
            .Block("DO", "FAN1").I(5).B(33).R("WEEK", "OFFICE", "DV")
            .Block("WEEK", "OFFICE").I(5).B(32).W(31).W(Nw8Database.Time(onHour, 0)).W(Nw8Database.Time(18, 0)).W(0).W(0).R().R().B(0).I(1).I(0)
            .Block("DAILY", "LOBBY").I(5).B(32).W(Nw8Database.Time(6, 30)).W(Nw8Database.Time(22, 0)).R().R().I(1).I(0)
            .Block("POLL", "REMOTE").I(5).L(0x020505).R("AI", "RAT", "AV").B(0).R()
            .Trend("TEMPS", "AI", "OAT")
            .Block("FLO2", "VAV1").B(5).I(5).B(0).I(300)
            .Block("MN", "ZONE1").B(7).I(5)
            .Block("SGRP2", "GRP1").B(1).B(5).I(5)
            .Block("LOOP", "PID1");
    }

    [Fact]
    public void ValidDatabaseGivesSummaryAndZipWithXmlAndReports() {
        string path = Site().Save();
        string dir = Path.GetDirectoryName(path);
        string log = Migrate(path, out bool result);
        Assert.True(result, log);
        // A clean site leaves report.txt empty.
        Assert.Equal("", log);
        // Ordinal order puts upper-case names first: SITE.DB, then SITE.zip ('.' sorts before
        // 'S'), then SITESummary.htm, and lower-case report.txt last.
        Assert.Equal(new[] { "SITE.DB", "SITE.zip", "SITESummary.htm", "report.txt" },
            Directory.GetFiles(dir).Select(Path.GetFileName).OrderBy(n => n, StringComparer.Ordinal));
        using (var zip = ZipFile.OpenRead(Path.Combine(dir, "SITE.zip"))) {
            Assert.Equal(new[] { "SITE.XML", "SITECR.htm", "SITEFlo2.htm", "SITEFull.htm", "SITEPrintGroup.htm", "SITESummary.htm", "SITEVEO.htm" },
                zip.Entries.Select(e => e.FullName).OrderBy(n => n, StringComparer.Ordinal));
            string xml;
            using (var reader = new StreamReader(zip.GetEntry("SITE.XML").Open())) xml = reader.ReadToEnd();
            // The week schedule becomes a schedule object, its user points at the new Dpt.
            Assert.Matches("NAME=\"Schedule:WEEK:OFFICE\"(.|\n)*NAME=\"TVP00001\"(.|\n)*Value=\"07\"(.|\n)*NAME=\"TVP00002\"(.|\n)*Value=\"18\"", xml);
            Assert.Contains("<Reference Object=\"~/NETWORK 8000 Interface/Application/Dpt:WEEK OFFICE/DV\" />", xml);
            // The trend and the Flo2 block each become an object of their own type.
            Assert.Contains("NAME=\"Trend:TEMPS:1\" TYPE=\"nw8000.trend.TLog\"", xml);
            Assert.Contains("NAME=\"VAV1\" TYPE=\"nw8000.Flo2\"", xml);
            string summary = Entry(zip, "SITESummary.htm");
            // The count covers all ten Site blocks. LOOP is counted but not migrated, the
            // schedules, the poll and the trend are converted to other objects, and the rest
            // migrate as they are.
            Assert.Contains("Total Blocks = 10 ", summary);
            Assert.Contains("Blocks Not Migrated LOOP:PID1 ", summary);
            Assert.Contains("Converted Object Schedule:OFFICE Schedule:LOBBY POLL:REMOTE Trend:TEMPS ", summary);
            Assert.Contains("Object Migrated Ai:OAT Do:FAN1 Flo2:VAV1 Mn:ZONE1 Sgrp2:GRP1 ", summary);
            // The cross reference lists the trend's first input, which points at AI:OAT AV.
            Assert.Contains("AI:OAT AV TREND:TEMPS INP1 ", Entry(zip, "SITECR.htm"));
            Assert.Contains("AI:OAT/AV", Entry(zip, "SITEVEO.htm"));
            // The setpoint 300 comes from the I(300) written for VAV1.
            Assert.Contains("FLOSP FLOW SETPOINT 300", Entry(zip, "SITEFlo2.htm"));
            // This group comes from the print records the Nw8Database constructor writes, whose
            // host is HOST1.
            Assert.Contains("Print Group#1 Type Host Name Node Address Host Name HOST1 ", Entry(zip, "SITEPrintGroup.htm"));
        }
    }

    [Fact]
    public void InvalidInputsEndWithTheirMessageInReportTxt() {
        // Only the folder of a saved empty database is used, so NONE.DB does not exist.
        string missing = Path.Combine(Path.GetDirectoryName(new Nw8Database().Save()), "NONE.DB");
        string shortFile = new Nw8Database().Save();
        // The fifty zero bytes end before the offsets the header is read from, and the resulting
        // index error text becomes the message.
        File.WriteAllBytes(shortFile, new byte[50]);
        var badByte = new Nw8Database();
        // The builder sets byte 80 to 1; here it is changed to 10.
        badByte[80] = 10;
        var cases = new[] {
            (missing, "Missing file."),
            (shortFile, "Index was outside the bounds of the array."),
            (badByte.Save(), "Not a valid NETWORK 8000 backup file."),
            (new Nw8Database(architecture: "01").Save(), "Not a valid NETWORK 8000 backup file, LCM Address present."),
            (new Nw8Database().Save(), "No NETWORK 8000 Blocks found."),
        };
        // An empty database passes the header checks and fails only because it has no blocks.
        foreach (var (path, message) in cases) {
            // report.txt holds just the message and one line break.
            Assert.Equal(message + Environment.NewLine, Migrate(path, out bool result));
            Assert.False(result);
            Assert.False(File.Exists(Path.ChangeExtension(path, ".zip")));
        }
    }

    [Fact]
    public void PollOutsideThisUnitBecomesAnAptAndLocalPollKeepsItsLink() {
        // REMOTE and LOCAL differ only in the value written by L. The first is reported as
        // external to this unit and becomes an Apt; the second stays a polled block.
        string full = Report(new Nw8Database()
            .Block("POLL", "REMOTE").I(5).L(0x020505).R("AI", "RAT", "AV").B(0).R()
            .Block("POLL", "LOCAL").I(5).L(0x020300).R("AI", "RAT", "AV").B(0).R(), "Full.htm");
        Assert.Contains("POLL REMOTE Apt: POLL REMOTE ", full);
        Assert.Contains("NAME AI:RAT/AV AInp NET02:TORRIDOR_05:AI:RAT/AV Issue: Link is external to this unit.", full);
        Assert.Contains("Polled block LcmAI:RAT/AV", full);

        // a converted poll takes over only the links to itself, not those to a poll whose name starts alike
        string path = new Nw8Database()
            .Block("POLL", "P1").I(5).L(0x020505).R("DI", "X", "DV").B(1).R()
            .Block("POLL", "P12").I(5).L(0x020300).R("AI", "RAT", "AV").B(0).R()
            .Block("DO", "FAN1").I(5).B(33).R("POLL", "P12", "PV")
            .Block("DO", "FAN2").I(5).B(33).R("POLL", "P1", "PV").Save();
        // Both references must resolve without any report text.
        Assert.Equal("", Migrate(path, out bool result));
        string xml;
        using (var zip = ZipFile.OpenRead(Path.ChangeExtension(path, ".zip")))
        using (var reader = new StreamReader(zip.GetEntry("SITE.XML").Open())) xml = reader.ReadToEnd();
        // [^@] also matches line breaks, which . does not, so the pattern can span XML lines. FAN1
        // keeps its link to the local P12, while FAN2's link to the external P1 is rewritten to
        // the DPT object.
        Assert.Matches("NAME=\"FAN1\"[^@]*?Application/POLL:P12/PV\"[^@]*NAME=\"FAN2\"[^@]*?Application/DPT:POLL P1/PV\"", xml);
    }

    [Fact]
    public void ReportsTakePrintGroupsVeoTablesAndTheSiteTextWhole() {
        var db = new Nw8Database().Block("AI", "OAT").I(5).B(0).B(1);
        // the site text holds braces
        db.Text(316, "SITE {12}", 14);
        // the first print device has an unknown type, the second names a host
        db[436] = 3;
        // Bytes 443 and 444 overwrite the builder's second print record, and the report lists
        // HOST2 in group 1.
        db[443] = 1;
        db.Text(444, "HOST2", 6);
        // an entry in the last of the ten VEO tables
        db.Text(1818 + 9 * 421, "DO", 6);
        // Tables start at offset 1818 and are 421 bytes apart, so table ten starts at 1818 + 9 ×
        // 421 = 5607. Each entry holds a 6-byte type, a 9-byte name and a 6-byte attribute.
        db.Text(1818 + 9 * 421 + 6, "FAN1", 9);
        db.Text(1818 + 9 * 421 + 15, "DV", 6);
        string path = db.Save();
        Assert.Equal("", Migrate(path, out bool result));
        using (var zip = ZipFile.OpenRead(Path.ChangeExtension(path, ".zip"))) {
            Assert.Contains("Print Group#1 Type Host Name Node Address Host Name HOST2 ", Entry(zip, "SITEPrintGroup.htm"));
            Assert.Contains("DO:FAN1/DV", Entry(zip, "SITEVEO.htm"));
            // The site text appears in the Flo2 report exactly as written, braces included.
            Assert.Contains("SITE {12}", Entry(zip, "SITEFlo2.htm"));
        }
    }


    [Fact]
    public void MicroNetAddressesOutOfRangeOrRepeatedAreResetAndReported() {
        // ZONE1 and ZONE2 both use bus address 7, and ZONE3 uses 255.
        string full = Report(new Nw8Database()
            .Block("MN", "ZONE1").B(7).I(5)
            .Block("MN", "ZONE2").B(7).I(5)
            .Block("MN", "ZONE3").B(255).I(5), "Full.htm");
        // The second use of 7 is reset to 0 and reported with its old value.
        Assert.Contains("MN ZONE2 Mn ZONE2 Parameters Display Name Value Units Comments Property Editor Tab = Parameters Addr - Bus address 0 Issue: Duplicate Address Found, reset to 0. was 7", full);
        // 255 is reported as out of range but is shown unchanged.
        Assert.Contains("Addr - Bus address 255 Issue: Address assigned is out of range. was 255", full);
        // The first block with address 7 keeps it, with no issue.
        Assert.Contains("MN ZONE1 Mn ZONE1 Parameters Display Name Value Units Comments Property Editor Tab = Parameters Addr - Bus address 7 UpTim", full);
    }

    [Fact]
    public void UnusedScheduleTrendWithoutPointsAndBadUnitsAreIssues() {
        string full = Report(new Nw8Database()
            .Block("DAILY", "LOBBY").I(5).B(32).W(Nw8Database.Time(6, 30)).W(Nw8Database.Time(22, 0)).R().R().I(1).I(0)
            .Trend("EMPTY", "", "")
            .Block("AI", "OAT").I(5).B(99).B(1), "Full.htm");
        // Nothing references LOBBY's output, so its schedule is flagged as unused.
        Assert.Contains("OFTIM 22:00:00 Off Time 22:00:00 Issue: Schedule output is not used.", full);
        // A trend whose point reference is empty is not converted.
        Assert.Contains("Issue: Trend block not converted it has no defined log points", full);
        // Units byte 99, where Site uses 0, gives the units issue.
        Assert.Contains("Issue: Units type was not migrated.", full);
    }

    [Fact]
    public void SecondDatabaseInTheSameProcessIsReportedWithItsOwnSchedules() {
        // The first run leaves the process's static state used. The second run, with an 8:00 on
        // time, must report 08:00 and not the first site's 07:00.
        Report(Site(), "Full.htm");
        Assert.Contains("ONTIM 08:00:00 On Time 08:00:00", Report(Site(8), "Full.htm"));
    }
}
