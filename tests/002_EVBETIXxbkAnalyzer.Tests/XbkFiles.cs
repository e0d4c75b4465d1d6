/*
 * Builds synthetic .xbk backups for the UI tests: Entries returns a name-to-bytes map of marker
 * entries with empty content, three SQLite databases made by Db, and UDT files zipped by ZipBytes,
 * and Zip or Tar writes such a map to an archive. Database rows are built around the fixed UTC
 * Time and store timestamps as integers parsed from Stamp. NewDir records each temporary folder so
 * that Cleanup can delete it, and Pump keeps the WinForms message loop running while tests wait
 * for background work.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using ICSharpCode.SharpZipLib.Tar;
using ICSharpCode.SharpZipLib.Zip;
using EVBETIX_xbk_Analyzer;

/// <summary>Makes .xbk backups for the tests: the three SQLite databases, metadata entries and UDT files, as zip or tar.</summary>
static class XbkFiles
{
    /// <summary>
    /// All records are placed relative to this UTC instant; tests compare against it after
    /// ToLocalTime or a fixed offset.
    /// </summary>
    public static readonly DateTime Time = new DateTime(2024, 1, 1, 12, 0, 0, DateTimeKind.Utc);
    public const string LogGuid = "AAECAwQFBgcICQoLDA0ODw";   // 22-character Base64 GUID of the trend log
    public const string Log2Guid = "VVVVVVVVVVVVVVVVVVVVVQ";
    public const string ServerGuid = "EBESExQVFhcYGRobHB0eHw";

    static readonly List<string> dirs = new List<string>();

    public static string NewDir()
    {
        // The "N" format gives 32 hex digits without dashes, so each folder name is unique.
        string d = Path.Combine(Path.GetTempPath(), "xbktest_" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(d);
        dirs.Add(d);
        return d;
    }

    /// <summary>Removes the folders the test made.</summary>
    public static void Cleanup()
    {
        foreach (string d in dirs)
        {
            Directory.Delete(d, true);
        }
        dirs.Clear();
    }

    /// <summary>
    /// The result is a string; callers parse it to long to store it in INTEGER columns.
    /// </summary>
    public static string Stamp(DateTime t)
    {
        return Functions.DateTimeToDateTimeEvbetix(t);
    }

    static void Exec(SQLiteConnection c, string sql, params object[] values)
    {
        using (SQLiteCommand cmd = new SQLiteCommand(sql, c))
        {
            for (int i = 0; i < values.Length; i++)
            {
                cmd.Parameters.AddWithValue("@p" + i, values[i]);
            }
            cmd.ExecuteNonQuery();
        }
    }

    /// <summary>
    /// Builds a database in a temporary file and returns its bytes. Closing the connection and
    /// clearing System.Data.SQLite's pools releases the file so it can be read and deleted.
    /// SQLite's default rollback journal is left in place, which the Databases test expects to see
    /// reported as delete mode.
    /// </summary>
    static byte[] Db(Action<SQLiteConnection> fill)
    {
        string f = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".db");
        using (SQLiteConnection c = new SQLiteConnection("Data Source=" + f))
        {
            c.Open();
            fill(c);
        }
        SQLiteConnection.ClearAllPools();
        byte[] b = File.ReadAllBytes(f);
        File.Delete(f);
        return b;
    }

    static void Obj(SQLiteConnection c, long id, string type, string name, string guid, string path)
    {
        // ParentId is always 0 and DESCR empty; the path goes into its own table under the same
        // id.
        Exec(c, "INSERT INTO ObjectInstance VALUES (@p0, 0, @p1, @p2, @p3, '')", id, type, name, guid);
        Exec(c, "INSERT INTO ObjectInstancePath VALUES (@p0, @p1)", id, path);
    }

    /// <summary>
    /// The property id counter is static, starting at 100 and growing across every database built
    /// in the process.
    /// </summary>
    static long prop = 100;
    static void Prop(SQLiteConnection c, long obj, string name, string type, long? i, string s)
    {
        // RealValue is always NULL; a property carries either an integer or a string.
        Exec(c, "INSERT INTO PropertyInstance VALUES (@p0, @p1, @p2, @p3, @p4, NULL, @p5)", prop++, obj, name, type, i, s);
    }

    /// <summary>configuration.db: the local server at fullPath, two trend logs, one upgrade, one private TGML graphic, one server link.</summary>
    public static byte[] ConfigDb(string fullPath)
    {
        return Db(c =>
        {
            Exec(c, "CREATE TABLE ObjectType (Id INTEGER, Name TEXT, Base TEXT)");
            Exec(c, "CREATE TABLE ObjectInstance (Id INTEGER, ParentId INTEGER, TypeName TEXT, NAME TEXT, GUID TEXT, DESCR TEXT)");
            Exec(c, "CREATE TABLE ObjectInstancePath (Id INTEGER, Path TEXT)");
            Exec(c, "CREATE TABLE PropertyInstance (Id INTEGER, ObjectInstanceId INTEGER, Name TEXT, TypeName TEXT, IntValue INTEGER, RealValue REAL, StringValue TEXT)");
            Exec(c, "CREATE TABLE PropertyType (Id INTEGER, Name TEXT)");
            Exec(c, "CREATE TABLE Property (Id INTEGER, ObjectTypeId INTEGER, Name TEXT, InitValue TEXT, InitValueDataType INTEGER)");
            Exec(c, "CREATE TABLE EnumItem (PropertyTypeId INTEGER, Name TEXT, Value INTEGER)");
            Exec(c, "CREATE TABLE BindingEntry (Id INTEGER, SubjectId INTEGER, SubjectPropertyId INTEGER, TargetId INTEGER, TargetProperty TEXT, Locked INTEGER, Disabled INTEGER, ValidState INTEGER, InvalidCode INTEGER, TransferState INTEGER, TransferRate INTEGER, DeltaFilter REAL, Retransmit INTEGER, ForeignReference TEXT)");
            Exec(c, "CREATE TABLE ConfiguredVariableValue (ObjectInstanceId INTEGER, StringValue TEXT)");
            // The graphic's type has Base tgml.TGML, while the other types are their own base.
            Exec(c, "INSERT INTO ObjectType VALUES (1, 'trend.TLog', 'trend.TLog'), (2, 'private.Graphic1', 'tgml.TGML'), (3, 'server.history.UpgradeEvent', 'server.history.UpgradeEvent'), (4, 'trend.ManualTLog', 'trend.ManualTLog')");
            // The local server object sits at path "~" and gets fullPath as a property; the child
            // objects' paths are built from the same fullPath.
            Obj(c, 1, "server.AS-P", "AS1", ServerGuid, "~");
            Prop(c, 1, "FullPath", "system.pt.base.Path", null, fullPath);
            Prop(c, 1, "HWVersion", "system.pt.String", null, "HW-7");
            Obj(c, 2, "trend.TLog", "Log1", LogGuid, fullPath + "/Trends/Log1");
            Obj(c, 6, "trend.ManualTLog", "Log2", Log2Guid, fullPath + "/Trends/Log2");
            Obj(c, 3, "server.history.UpgradeEvent", "Up1", "IiIiIiIiIiIiIiIiIiIiIg", fullPath + "/History/Up1");
            Prop(c, 3, "FromVersion", "system.pt.String", null, "1.8.1");
            Prop(c, 3, "ToVersion", "system.pt.String", null, "1.9.2");
            // The upgrade time is stored as an integer stamp ten days before Time.
            Prop(c, 3, "TimeOfUpgrade", "system.pt.DateTime", long.Parse(Stamp(Time.AddDays(-10))), null);
            Obj(c, 4, "private.Graphic1", "Graphic1", "MzMzMzMzMzMzMzMzMzMzMw", fullPath + "/Graphics/Graphic1");
            Obj(c, 5, "server.communication.ServerLink", "ES1", "RERERERERERERERERERERA", "/ES1/Servers/AS1/ES1");
            Prop(c, 5, "ServerName", "system.pt.base.Path", null, "/ES1");
            Prop(c, 5, "Address", "system.net.HostAddress", null, "10.1.2.3");
            // Port and protocol are integer properties; the Servers test expects this row to read
            // 4444 and tcp.
            Prop(c, 5, "Port", "system.net.CommunicationPort", 4444, null);
            Prop(c, 5, "Protocol", "system.net.CommunicationProtocol", 2, null);
        });
    }

    /// <summary>event.db with three alarm records; trend.db with three samples and one event record in each of the two trend logs.</summary>
    public static byte[] EventDb()
    {
        return Db(c =>
        {
            Exec(c, "CREATE TABLE ___lsm_recordtypes (TYPE TEXT, ENUM INTEGER)");
            Exec(c, "INSERT INTO ___lsm_recordtypes VALUES ('system.events.AlarmRecord', 1)");
            Exec(c, "CREATE TABLE t_7E_2FSystem_2FEvents_2FEventLog_2FEventRecords (ID INTEGER, TimeStamp INTEGER, TriggeredTimestamp INTEGER, AcknowledgeTime INTEGER, TYPEID INTEGER, SystemEventId INTEGER, SystemAlarmId INTEGER, AlarmState INTEGER, PreviousAlarmState INTEGER, SourceName TEXT, Source TEXT, UserName TEXT, Priority INTEGER)");
            for (int i = 0; i < 3; i++)
            {
                // Record i is stamped i hours before Time, with TYPEID 1 matching the single type
                // registered above, AlarmState 1 and user admin.
                Exec(c, "INSERT INTO t_7E_2FSystem_2FEvents_2FEventLog_2FEventRecords VALUES (@p0, @p1, 0, 0, 1, 0, 0, 1, 0, @p2, 'src', 'admin', 5)",
                    i, long.Parse(Stamp(Time.AddHours(-i))), "Alarm" + i);
            }
        });
    }

    public static byte[] TrendDb()
    {
        return Db(c =>
        {
            Exec(c, "CREATE TABLE ___lsm_recordtypes (TYPE TEXT, ENUM INTEGER)");
            Exec(c, "INSERT INTO ___lsm_recordtypes VALUES ('trend.TLogValueRecord', 1), ('trend.TLogEventRecord', 2)");
            foreach (string guid in new[] { LogGuid, Log2Guid })
            {
                // Each log's table name comes from its GUID through the same Functions calls the
                // tests use to predict it.
                string table = Functions.TrendGuidToTableName(Functions.GuidB64ToGuidHex(guid));
                Exec(c, "CREATE TABLE " + table + " (ID INTEGER, TimeStamp INTEGER, Value REAL, TYPEID INTEGER, Event INTEGER, Description TEXT, Comment TEXT, MeterConstant REAL, MaxValue REAL)");
                for (int i = 0; i < 3; i++)
                {
                    // Sample i has value 20.5 + i and is stamped 15·i minutes before Time, so 20.5
                    // is the newest.
                    Exec(c, "INSERT INTO " + table + " VALUES (@p0, @p1, @p2, 1, NULL, '', '', NULL, NULL)", i, long.Parse(Stamp(Time.AddMinutes(-15 * i))), 20.5 + i);
                }
                // The event record has id 9, TYPEID 2, Event 3 and a NULL value, and sits an hour
                // before Time.
                Exec(c, "INSERT INTO " + table + " VALUES (9, @p0, NULL, 2, 3, '', '', NULL, NULL)", long.Parse(Stamp(Time.AddHours(-1))));
            }
        });
    }

    /// <summary>The entries of a 1.9.2 AS-P backup; fullPath is the local server's FullPath.</summary>
    public static Dictionary<string, byte[]> Entries(string fullPath = "/ES1/Servers/AS1")
    {
        // The marker entries carry their information in the entry name and share one empty array;
        // tests add or remove keys in the returned map to change how the backup is read.
        byte[] none = new byte[0];
        return new Dictionary<string, byte[]>
        {
            { "1.9.2.serverrevision", none },
            { "20240101-120000.backuptime", none },
            { "SN12345.serverserialnr", none },
            { "_ES1_Servers_AS1.servername", none },
            { "server.AS-P.servertype", none },
            { "backup.comment", Encoding.UTF8.GetBytes("nightly") },
            { "db/configuration.db", ConfigDb(fullPath) },
            { "db/event.db", EventDb() },
            { "db/trend.db", TrendDb() },
            { "UDT/pr/private/Graphic1___FILE.cdata", ZipBytes("Graphic1.tgml", "<Tgml>g1</Tgml>") },
            { "UDT/pu/public/lon2/devicetemplates/pid9000010203040506.xml", Encoding.UTF8.GetBytes("<Template/>") },
            { "UDT/pu/public/lon2/devicetemplates/pid9000010203040506___XIF.cdata", ZipBytes("x.xif", "File: x.xif\r\nline2\r\nline3\r\nline4\r\n90:00:01:02:03:04:05:06\r\n") },
        };
    }

    /// <summary>
    /// Disposing the ZipOutputStream finishes the archive and closes the MemoryStream, whose
    /// ToArray still works after it is closed.
    /// </summary>
    public static byte[] ZipBytes(string name, string text)
    {
        using (MemoryStream ms = new MemoryStream())
        {
            using (ZipOutputStream z = new ZipOutputStream(ms))
            {
                byte[] b = Encoding.UTF8.GetBytes(text);
                z.PutNextEntry(new ZipEntry(name) { Size = b.Length });
                z.Write(b, 0, b.Length);
                z.CloseEntry();
            }
            return ms.ToArray();
        }
    }

    /// <summary>
    /// Creates the parent folder, writes the archive comment and the entries in the map's
    /// enumeration order, and returns the path so it can be passed straight to Open.
    /// </summary>
    public static string Zip(string path, Dictionary<string, byte[]> entries)
    {
        Directory.CreateDirectory(Path.GetDirectoryName(path));
        using (ZipOutputStream z = new ZipOutputStream(File.Create(path)))
        {
            z.SetComment("nightly");
            foreach (var e in entries)
            {
                z.PutNextEntry(new ZipEntry(e.Key) { Size = e.Value.Length });
                z.Write(e.Value, 0, e.Value.Length);
                z.CloseEntry();
            }
        }
        return path;
    }

    public static string Tar(string path, Dictionary<string, byte[]> entries)
    {
        Directory.CreateDirectory(Path.GetDirectoryName(path));
        // Entry names are encoded as UTF-8 in the tar headers.
        using (TarOutputStream t = new TarOutputStream(File.Create(path), Encoding.UTF8))
        {
            foreach (var e in entries)
            {
                TarEntry te = TarEntry.CreateTarEntry(e.Key);
                te.Size = e.Value.Length;
                t.PutNextEntry(te);
                t.Write(e.Value, 0, e.Value.Length);
                t.CloseEntry();
            }
        }
        return path;
    }

    /// <summary>Lets the UI thread run until done() holds.</summary>
    public static void Pump(Func<bool> done, int timeoutMs = 60000)
    {
        // done is checked before the deadline, so a condition that already holds returns at once;
        // otherwise DoEvents dispatches pending messages, such as background worker completions
        // and timer ticks, every 10 ms until the timeout throws.
        DateTime end = DateTime.Now.AddMilliseconds(timeoutMs);
        while (!done())
        {
            if (DateTime.Now > end)
            {
                throw new TimeoutException();
            }
            Application.DoEvents();
            Thread.Sleep(10);
        }
    }
}
