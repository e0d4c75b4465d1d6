/*
 * These tests check EVBETIXDatabase against a SQLite configuration.db that ConfigDb builds in a
 * temporary file. They verify that tgmlDetails maps only private types based on tgml.TGML to an
 * instance path. They also check that a second instance of a type does not replace the first path,
 * and that close removes the database file but leaves a similarly named neighbour.
 */
using System;
using System.Data.SQLite;
using System.IO;
using TGML_XBK_Extractor;
using Xunit;

public class EVBETIXDatabaseTests
{
    /// <summary>A configuration.db with two private TGML types, a public one and a private non-TGML one; extra adds a second instance of Graphic1.</summary>
    static string ConfigDb(bool extra)
    {
        // The random GUID gives each test its own database file.
        string f = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + "_configuration.db");
        using (SQLiteConnection c = new SQLiteConnection("Data Source=" + f))
        {
            c.Open();
            // ObjectInstance.TypeName links an instance to ObjectType.Name, and ObjectInstancePath
            // rows share the instance Id.
            string sql = "CREATE TABLE ObjectType (Id INTEGER, Name TEXT, Base TEXT);" +
                "CREATE TABLE ObjectInstance (Id INTEGER, ParentId INTEGER, TypeName TEXT, NAME TEXT, GUID TEXT, DESCR TEXT);" +
                "CREATE TABLE ObjectInstancePath (Id INTEGER, Path TEXT);" +
                "INSERT INTO ObjectType VALUES (1, 'private.Graphic1', 'tgml.TGML'), (2, 'private.Graphic2', 'tgml.TGML'), (3, 'public.Shared', 'tgml.TGML'), (4, 'private.Prog', 'menta.Program');" +
                "INSERT INTO ObjectInstance VALUES (10, 0, 'private.Graphic1', 'G1', 'a', ''), (11, 0, 'private.Graphic2', 'G2', 'b', ''), (12, 0, 'public.Shared', 'S', 'c', ''), (13, 0, 'private.Prog', 'P', 'd', '');" +
                "INSERT INTO ObjectInstancePath VALUES (10, '/ES1/Graphics/G1'), (11, '/ES1/Graphics/G2'), (12, '/ES1/S'), (13, '/ES1/P');";
            if (extra)
            {
                sql += "INSERT INTO ObjectInstance VALUES (14, 0, 'private.Graphic1', 'G1b', 'e', ''); INSERT INTO ObjectInstancePath VALUES (14, '/ES1/Graphics/G1b');";
            }
            using (SQLiteCommand cmd = new SQLiteCommand(sql, c))
            {
                cmd.ExecuteNonQuery();
            }
        }
        return f;
    }

    [Fact]
    public void MapsPrivateTgmlTypesToPaths_AndCloseDeletesOnlyItsCopy()
    {
        string f = ConfigDb(false);
        string other = f + ".keep";
        File.WriteAllText(other, "x");
        EVBETIXDatabase db = new EVBETIXDatabase(f);
        // The count is 2 because public.Shared has the wrong prefix and private.Prog is not based
        // on tgml.TGML.
        Assert.Equal(2, db.tgmlDetails.Count);
        Assert.Equal("/ES1/Graphics/G1", db.tgmlDetails["private.Graphic1"]);
        Assert.Equal("/ES1/Graphics/G2", db.tgmlDetails["private.Graphic2"]);
        db.close();
        Assert.False(File.Exists(f));
        // A file whose name only starts with the database path must survive close.
        Assert.True(File.Exists(other));
        // A second close after the file is gone must not throw.
        db.close();
        File.Delete(other);
    }

    [Fact]
    public void TwoInstancesOfOneType_KeepTheFirstPath()
    {
        string f = ConfigDb(true);
        EVBETIXDatabase db = new EVBETIXDatabase(f);
        // Instance 14 adds no entry and does not overwrite the path stored for instance 10.
        Assert.Equal(2, db.tgmlDetails.Count);
        Assert.Equal("/ES1/Graphics/G1", db.tgmlDetails["private.Graphic1"]);
        // This test never calls close, so it deletes the database file itself.
        File.Delete(f);
    }
}
