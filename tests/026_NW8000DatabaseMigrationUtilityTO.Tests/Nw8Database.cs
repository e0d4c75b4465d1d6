using System;
using System.IO;
using System.Text;

/// <summary>
/// Builds a NETWORK 8000 database file byte by byte, in the layout the migration reads.
/// </summary>
public class Nw8Database {
    const int FirstBlock = 6800;
    readonly byte[] data = new byte[12000];
    int next = FirstBlock;
    int last;

    public Nw8Database(string torridor = "003", string host = "02", string architecture = "00") {
        Text(0, torridor + host + architecture, 7);
        data[80] = 1;
        // Header chain from 0x80: hop 5 is the user block, hop 9 the units, hop 10 the blocks.
        int[] hops = { 128, 140, 150, 160, 170, 300, 180, 190, 200, 6100 };
        for (int i = 0; i < hops.Length - 1; i++) Int(hops[i] + 5, hops[i + 1]);
        Int(6105, 0);
        Text(316, "TEST SITE", 14);
        Text(6116, "DEG F", 6);
        data[6122] = 1;
        Text(6116 + 7, "%RH", 6);
        Text(6100 + 0xF0, "OFF", 6);
        Text(6100 + 0xF0 + 6, "ON", 6);
        Text(6100 + 0xF0 + 12, "STOP", 6);
        Text(6100 + 0xF0 + 18, "RUN", 6);
        // Print groups: a chain from offset 3, records 16 bytes into its third block.
        Int(8, 400); Int(405, 410); Int(415, 420);
        data[436] = 1; Text(437, "HOST1", 6);
        data[443] = 2; data[444] = 1; data[445] = 3; data[446] = 9; data[448] = 2;
        // One VEO entry in the status table.
        Text(894, "AI", 6); Text(900, "OAT", 9); Text(909, "AV", 6);
    }

    public byte this[int index] { get => data[index]; set => data[index] = value; }

    /// <summary>Starts a block; the values that follow go in template order.</summary>
    public Nw8Database Block(string type, string name) {
        if (last == 0) Int(6105, next); else Int(last + 5, next);
        last = next;
        Text(next + 9, type, 6);
        Text(next + 15, name, 9);
        next += 24;
        return this;
    }

    public Nw8Database I(int value) { BitConverter.GetBytes((short)value).CopyTo(data, next); next += 2; return this; }
    public Nw8Database W(int value) { BitConverter.GetBytes((ushort)value).CopyTo(data, next); next += 2; return this; }
    public Nw8Database L(int value) { Int(next, value); next += 4; return this; }
    public Nw8Database B(int value) { data[next++] = (byte)value; return this; }
    public Nw8Database C(string text, int length) { Text(next, text, length); next += length; return this; }

    /// <summary>A reference to a block output; no arguments leaves it empty.</summary>
    public Nw8Database R(string type = "", string name = "", string attribute = "") {
        Text(next, type, 6); Text(next + 6, name, 9); Text(next + 15, attribute, 6);
        next += 21;
        return this;
    }

    /// <summary>A trend block logging one point every 5 minutes.</summary>
    public Nw8Database Trend(string name, string type, string point) {
        return Block("TREND", name).C(name, 16).I(5).I(100).B(0).B(0).B(0).B(0)
            .R(type, point, type.Length > 0 ? "AV" : "").R().R().R().B(0).W(0).W(0).B(1).I(0).I(5).I(0).R().R().R();
    }

    public static int Time(int hour, int minute) => hour * 2048 + minute * 32;

    public string Save(string name = "SITE.DB") {
        string dir = Path.Combine(Path.GetTempPath(), "nw8-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        string path = Path.Combine(dir, name);
        File.WriteAllBytes(path, data);
        return path;
    }

    void Int(int offset, int value) => BitConverter.GetBytes(value).CopyTo(data, offset);

    /// <summary>Writes text at offset in a field of length bytes, the rest of the field zero.</summary>
    public void Text(int offset, string text, int length) {
        Array.Clear(data, offset, length);
        Encoding.ASCII.GetBytes(text).CopyTo(data, offset);
    }
}
