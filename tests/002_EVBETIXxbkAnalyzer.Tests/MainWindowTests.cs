/*
 * Drives frmMain end to end against xbk backups that XbkFiles builds in a fresh folder per test.
 * The tests open single zip, tar and gzip backups and read the header rows. They run load checks
 * over folders of backups, then inspect the server objects, list rows, report forms and the
 * encrypted saved report. Load checks run on the form's background worker, so RunCheck starts one
 * and pumps messages until it is over before anything is asserted. One test rewrites the
 * analyzer's config file and puts the saved text back in a finally block.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;
using EVBETIX_xbk_Analyzer;
using Xunit;

/// <summary>The main window opens a backup, runs the load check, shows a server's report and saves the load report.</summary>
public class MainWindowTests : IDisposable
{
    /// <summary>
    /// xUnit creates one instance per test and disposes it afterwards, so the files XbkFiles made
    /// are cleaned up after every test, including failed ones.
    /// </summary>
    public void Dispose()
    {
        XbkFiles.Cleanup();
    }

    static string Value(frmMain frm, string name)
    {
        // First throws when no row has that text in its first column, so a missing header field
        // fails the test with an exception rather than a mismatch.
        return frm.lvBackup.Items.Cast<ListViewItem>().First(i => i.Text == name).SubItems[1].Text;
    }

    [Fact]
    public void OpenXbk_ZipAndTarShowTheHeader_GzipIsRefused()
    {
        string dir = XbkFiles.NewDir();
        string zip = XbkFiles.Zip(Path.Combine(dir, "a.xbk"), XbkFiles.Entries());
        string tar = XbkFiles.Tar(Path.Combine(dir, "b.xbk"), XbkFiles.Entries());
        using (frmMain frm = new frmMain())
        {
            // The same form opens the zip and then the tar, so the tar's values must replace the
            // zip's and both formats must give an identical header.
            foreach (string f in new[] { zip, tar })
            {
                frm.OpenXbk(f);
                Assert.Equal("/ES1/Servers/AS1", Value(frm, "Server Name"));
                Assert.Equal("AS-P", Value(frm, "Server Type"));
                Assert.Equal("1.9.2", Value(frm, "Server Version"));
                Assert.Equal("SN12345", Value(frm, "Serial Number"));
                Assert.Equal(XbkFiles.Time.ToLocalTime().ToString(), Value(frm, "Backup Time"));
                Assert.Equal("nightly", Value(frm, "Comment"));
                Assert.Equal(Functions.lenToFileSize(frm.xbk.SizeConfiguration), Value(frm, "Configuration"));
                Assert.True(frm.xbk.SizeEvent > 0 && frm.xbk.SizeTrend > 0);
            }
            // Checked once after the loop, so it shows the archive kind of the last backup opened,
            // which is the tar.
            Assert.Equal("tar", Value(frm, "Archive"));

            // Gzip data with the xbk extension: 300 zero bytes compressed. OpenXbk is expected to
            // refuse it with an Error row rather than throw.
            string gz = Path.Combine(dir, "c.xbk");
            using (var g = new System.IO.Compression.GZipStream(File.Create(gz), System.IO.Compression.CompressionMode.Compress))
            {
                g.Write(new byte[300], 0, 300);
            }
            frm.OpenXbk(gz);
            Assert.Equal("Could not read xbk file", Value(frm, "Error"));
        }
    }

    static frmMain RunCheck(string folder, bool custom)
    {
        // The caller owns the returned form and must dispose it.
        frmMain frm = new frmMain();
        frm.Show();
        frm.StartLoadCheck(folder, custom);
        // Waits until the worker is no longer busy and btnAbort is disabled again, so the
        // assertions see the finished check.
        XbkFiles.Pump(() => !frm.bgWorkCheck.IsBusy && !frm.btnAbort.Enabled);
        return frm;
    }

    static string Errors(EvbetixServerInfo s)
    {
        // An error report may be stored base64-encoded; it is decoded only when isBase64 accepts
        // it, otherwise returned unchanged.
        return new Functions().isBase64(s.ErrorReport) ? new Functions().Base64Decode(s.ErrorReport) : s.ErrorReport;
    }

    [Fact]
    public void LoadCheck_ChecksEachServer_ListsResults_AndShowsReports()
    {
        string dir = XbkFiles.NewDir();
        // Two backups in one server folder: the older one carries another server name. The test
        // expects AS1_20240101.xbk to be the one checked.
        XbkFiles.Zip(Path.Combine(dir, "AS1", "AS1_20231231.xbk"), XbkFiles.Entries("/ES1/Servers/OLD"));
        XbkFiles.Zip(Path.Combine(dir, "AS1", "AS1_20240101.xbk"), XbkFiles.Entries());
        // tar, its XIF source gzip-compressed
        Dictionary<string, byte[]> e2 = XbkFiles.Entries();
        using (MemoryStream ms = new MemoryStream())
        {
            using (var g = new System.IO.Compression.GZipStream(ms, System.IO.Compression.CompressionMode.Compress))
            {
                // The fifth line carries the program ID 90:00:01:02:03:04:05:06, which without
                // colons equals the 9000010203040506 in the entry name. In AS4 the last byte is 07
                // instead, giving "Mismatching program ID".
                byte[] xif = Encoding.UTF8.GetBytes("1\r\n2\r\n3\r\n4\r\n90:00:01:02:03:04:05:06\r\n");
                g.Write(xif, 0, xif.Length);
            }
            e2["UDT/pu/public/lon2/devicetemplates/pid9000010203040506___XIF.cdata"] = ms.ToArray();
        }
        XbkFiles.Tar(Path.Combine(dir, "AS2", "AS2_20240101.xbk"), e2);
        // damaged: the stored configuration.db has its bytes flipped, so its CRC fails on extraction
        Dictionary<string, byte[]> e3 = XbkFiles.Entries();
        string damaged = XbkFiles.Zip(Path.Combine(dir, "AS3", "AS3.xbk"), e3);
        byte[] raw = File.ReadAllBytes(damaged);
        // Inverts the 16 bytes that start 100 bytes past the first occurrence of the entry name.
        // If the name were not found, IndexOf's -1 would start them at offset 99.
        int at = IndexOf(raw, Encoding.ASCII.GetBytes("db/configuration.db")) + 100;
        for (int i = at; i < at + 16; i++) raw[i] ^= 0xFF;
        File.WriteAllBytes(damaged, raw);
        // a server name with an en dash, a broken XML file, a XIF whose program ID differs, a DRF without its
        // resource files and an event.db that is no database
        Dictionary<string, byte[]> e4 = XbkFiles.Entries("/ES1/Servers/AS\u20134");
        e4["UDT/pu/public/broken.xml"] = Encoding.UTF8.GetBytes("<a><b></a>");
        e4["UDT/pu/public/lon2/devicetemplates/pid9000010203040506___XIF.cdata"] = XbkFiles.ZipBytes("x.xif", "1\r\n2\r\n3\r\n4\r\n90:00:01:02:03:04:05:07\r\n");
        e4["UDT/pu/public/lon2/types/T1/drf_1.xml"] = Encoding.UTF8.GetBytes("<Drf/>");
        // 2048 'x' bytes in place of event.db must fail the event check with an integrity section,
        // while the trend check still passes.
        e4["db/event.db"] = Encoding.UTF8.GetBytes(new string('x', 2048));
        XbkFiles.Zip(Path.Combine(dir, "AS4", "AS4.xbk"), e4);

        using (frmMain frm = RunCheck(dir, false))
        {
            // the subfolders come in the file system's order
            List<EvbetixServerInfo> s = frm.analyzer.Servers.OrderBy(x => x.ServerName).ToList();
            // Servers are named after their folders, not the header: AS4's header holds the
            // en-dash name, and AS1's older backup holds OLD.
            Assert.Equal(new[] { "AS1", "AS2", "AS3", "AS4" }, s.Select(x => x.ServerName));
            Assert.Equal("AS1_20240101.xbk", s[0].XbkName);
            // Column 5 of each server row holds its overall result.
            Assert.Equal(new[] { "AS1 OK", "AS2 OK", "AS3 Damaged", "AS4 Error" }, frm.lvServers.Items.Cast<ListViewItem>().Select(i => i.Text + " " + i.SubItems[5].Text).OrderBy(x => x));
            Assert.True(s[0].OkConfiguration && s[0].OkEvent && s[0].OkTrend && s[0].OkUdt, Errors(s[0]));
            Assert.True(s[1].OkUdt, Errors(s[1]));
            Assert.Equal(1, s[0].tCount.TLog);
            Assert.Equal("1.9.2", s[0].UpgradeHistory.Single().ToVersion);
            Assert.Contains("Not all files extracted successfully", Errors(s[2]));
            Assert.Contains("configuration.db", Errors(s[2]));
            string e = Errors(s[3]);
            Assert.Contains("QC#29497", e);
            Assert.Contains("Error loading file: UDT/pu/public/broken.xml", e);
            Assert.Contains("Mismatching program ID", e);
            Assert.Contains("Missing resource file ENU source file (EVBETIX: T1)", e);
            Assert.Contains("*** Integrity Check ***", e);
            Assert.False(s[3].OkEvent);
            Assert.True(s[3].OkTrend);
            // One progress step per server folder: 4 folders give a maximum and final value of 4.
            Assert.Equal(4, frm.prgCheck.Maximum);
            Assert.Equal(4, frm.prgCheck.Value);
            // Every per-server work folder in the temp directory, named
            // "<name>_evbetix_xbk_analyzer", must be gone after a finished check.
            Assert.Empty(Directory.GetDirectories(Path.GetTempPath(), "AS*_evbetix_xbk_analyzer"));

            // "err" opens the error report and "inf" the information report. Each form's first
            // control holds the report text, and its title ends with the server name.
            Form err = frm.ShowServerReport(frm.analyzer.Servers.IndexOf(s[3]), "err");
            Assert.Contains("QC#29497", err.Controls[0].Text);
            Assert.EndsWith("AS4 - Error Report", err.Text);
            Form inf = frm.ShowServerReport(frm.analyzer.Servers.IndexOf(s[0]), "inf");
            Assert.Contains("Server Hardware: HW-7", inf.Controls[0].Text);
            Assert.Contains("- From: 1.8.1 - To: 1.9.2", inf.Controls[0].Text);
            err.Close();
            inf.Close();
        }
    }

    /// <summary>
    /// Returns the first start index of needle in hay, or -1. It compares a LINQ window at each
    /// position, so the cost grows with both lengths.
    /// </summary>
    static int IndexOf(byte[] hay, byte[] needle)
    {
        for (int i = 0; i < hay.Length - needle.Length; i++)
        {
            if (hay.Skip(i).Take(needle.Length).SequenceEqual(needle)) return i;
        }
        return -1;
    }

    [Fact]
    public void LoadCheck_CustomCheck_TakesEveryXbkOfTheFolder_AndReportDecryptsWithTheConfiguredKey()
    {
        string dir = XbkFiles.NewDir();
        string one = XbkFiles.Zip(Path.Combine(dir, "one.xbk"), XbkFiles.Entries());
        string two = XbkFiles.Tar(Path.Combine(dir, "two.xbk"), XbkFiles.Entries());
        using (frmMain frm = RunCheck(dir, true))
        {
            // With a custom check, every xbk directly in the folder is its own server, named after
            // its file name without extension.
            Assert.Equal(new[] { "one", "two" }, frm.analyzer.Servers.Select(x => x.ServerName));
            // each server's backup size is that of its own file
            Assert.Equal(new[] { new FileInfo(one).Length, new FileInfo(two).Length }, frm.analyzer.Servers.Select(x => x.XbkSize));
            string file = Path.Combine(dir, "report.txt");
            frm.SaveLoadReport(file);
            // The key comes from the EncryptionKey app setting of the analyzer's own exe config,
            // the same one SaveLoadReport uses.
            string key = ConfigurationManager.OpenExeConfiguration(typeof(frmMain).Assembly.Location).AppSettings.Settings["EncryptionKey"].Value;
            string xml = Decrypt(File.ReadAllText(file), key);
            Assert.Contains("<ServerName>two</ServerName>", xml);
            Assert.Contains("<SerialNumber>SN12345</SerialNumber>", xml);
        }
    }

    static string Decrypt(string b64, string key)
    {
        // The saved report is base64 of: 16 bytes salt, 16 bytes IV, then ciphertext. A report
        // decoding to 80 bytes, for example, leaves 48 bytes (three AES blocks) to decrypt.
        byte[] all = Convert.FromBase64String(b64);
        // PBKDF2 with 10000 iterations derives a 32-byte key from the text key and salt, so AES
        // runs with a 256-bit key in the CBC/PKCS7 defaults of Aes.Create.
        using (var kdf = new Rfc2898DeriveBytes(key, all.Take(16).ToArray(), 10000))
        using (Aes aes = Aes.Create())
        {
            aes.Key = kdf.GetBytes(32);
            aes.IV = all.Skip(16).Take(16).ToArray();
            byte[] plain = aes.CreateDecryptor().TransformFinalBlock(all, 32, all.Length - 32);
            return Encoding.UTF8.GetString(plain);
        }
    }

    [Fact]
    public void LoadCheck_FlagsCriticalSerialsAndVersionsFromTheSettings()
    {
        // The analyzer reads its settings from its assembly path plus ".config", so this file is
        // edited in place and restored in the finally block for the other tests.
        string cfgFile = typeof(frmMain).Assembly.Location + ".config";
        string saved = File.ReadAllText(cfgFile);
        try
        {
            // Replace only matches the exact empty-value entries. If the config held other values,
            // the text would stay unchanged and the assertions below would fail.
            File.WriteAllText(cfgFile, saved.Replace("key=\"SerialsCritical\" value=\"\"", "key=\"SerialsCritical\" value=\"SN1, SN12345\"")
                .Replace("key=\"VersionsCandidate\" value=\"\"", "key=\"VersionsCandidate\" value=\"1.9.2\""));
            string dir = XbkFiles.NewDir();
            XbkFiles.Zip(Path.Combine(dir, "one.xbk"), XbkFiles.Entries());
            using (frmMain frm = RunCheck(dir, true))
            {
                string e = Errors(frm.analyzer.Servers[0]);
                Assert.Contains("serial number SN12345 has a potential hardware issue", e);
                Assert.Contains("Version 1.9.2 is a release candidate", e);
                // Only VersionsCandidate is set, so 1.9.2 must be reported as a release candidate
                // and not as a critical version.
                Assert.DoesNotContain("critical issue and is not supported", e);
                Assert.False(frm.analyzer.Servers[0].ServerOk);
            }
        }
        finally
        {
            File.WriteAllText(cfgFile, saved);
        }
    }

    [Fact]
    public void LoadCheck_CanBeAborted()
    {
        string dir = XbkFiles.NewDir();
        Dictionary<string, byte[]> e = XbkFiles.Entries();
        // 100 server folders, S00 to S99, make the check long enough to be aborted while it runs.
        for (int i = 0; i < 100; i++)
        {
            XbkFiles.Zip(Path.Combine(dir, "S" + i.ToString("00"), "s.xbk"), e);
        }
        using (frmMain frm = new frmMain())
        {
            frm.Show();
            // Clicks Abort on the first progress report, so the check stops before any server row
            // is listed.
            frm.bgWorkCheck.ProgressChanged += (o, a) => frm.btnAbort.PerformClick();
            frm.StartLoadCheck(dir, false);
            XbkFiles.Pump(() => !frm.bgWorkCheck.IsBusy && !frm.btnAbort.Enabled);
            Assert.Equal("Load check aborted", frm.lblStatus.Text);
            Assert.Equal(0, frm.lvServers.Items.Count);
        }
        // the backup being read when the check was aborted can leave its work folder
        string left = Path.Combine(Path.GetTempPath(), "s_evbetix_xbk_analyzer");
        if (Directory.Exists(left)) Directory.Delete(left, true);
    }
}
