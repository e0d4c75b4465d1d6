/*
 * These tests check TraceLogReader against small temporary logs. Each test writes lines with
 * Write, builds a reader on that path, calls ReadTraceLog with an optional plugin filter, and then
 * inspects the parsed lines, the server info or LastError. The cases are a normal log, a prefix
 * filter, a port log with direction marks, and a missing file.
 */
using System;
using System.IO;
using TraceLogAnalysis;
using Xunit;

public class TraceLogReaderTests {
    /// <summary>
    /// Each argument becomes its own line, so a LineNumber asserted later is the 1-based position
    /// of that argument.
    /// </summary>
    static string Write(params string[] lines) {
        string path = Path.GetTempFileName();
        File.WriteAllLines(path, lines);
        return path;
    }

    [Fact]
    public void NormalLogKeepsFilteredPluginLinesAndServerInfo() {
        string path = Write(
            "2014-03-05 09:24:01.700 ~38360144: nsp.csc.CommonServerCore Type = Automation Server",
            "2014-03-05 09:24:01.701 ~38360144: nsp.csc.CommonServerCore Version = 1.9.1.95",
            "short line",
            "2014-03-05 09:24:01.712 ~38360144: nsp.pin.lon.comm.Log [CRQ ->] [ND [7F] 01 02",
            "2014-03-05 09:24:01.713 ~38360144: nsp.pin.lon.comm.Logger something else here");
        var reader = new TraceLogReader(path);
        // The filter keeps the "Log" line but drops the "Logger" line, and the short line is
        // skipped without failing the read.
        Assert.True(reader.ReadTraceLog("nsp.pin.lon.comm.Log"));
        Assert.Equal("Automation Server", reader.ServerType);
        // The version text gains a leading "v" that the log line does not contain.
        Assert.Equal("v1.9.1.95", reader.ServerVersion);
        var line = Assert.Single(reader.TraceLogLines);
        // The result is 4 because the kept line is the fourth written, and the skipped lines still
        // count.
        Assert.Equal(4, line.LineNumber);
        Assert.Equal("~38360144:", line.Handle);
        Assert.Equal("nsp.pin.lon.comm.Log", line.Plugin);
        Assert.Equal("[CRQ ->] [ND [7F] 01 02", line.Content);
        Assert.Equal(new DateTime(2014, 3, 5, 9, 24, 1, 712), line.TimeStamp);
    }

    [Fact]
    public void PrefixFilterMatchesEveryPluginUnderIt() {
        string path = Write(
            "2014-03-05 09:24:01.712 ~38360144: Modbus.ReadData field device FD148",
            "2014-03-05 09:24:01.713 ~38360144: Modbus.WriteData field device FD148",
            "2014-03-05 09:24:01.714 ~38360144: Bacnet.ReadData field device FD148",
            "2014-03-05 09:24:01.715 ~38360144: Modbus.ReadDataWithoutAnyContent");
        var reader = new TraceLogReader(path);
        // LastError is the assertion message, so a failed read reports its reason.
        Assert.True(reader.ReadTraceLog("Modbus."), reader.LastError);
        // Three lines have plugins starting with "Modbus.", and the Bacnet line is excluded.
        Assert.Equal(3, reader.TraceLogLines.Count);
        // The fourth line has nothing after its plugin token, so its Content is an empty string.
        Assert.Equal("", reader.TraceLogLines[2].Content);
    }

    [Fact]
    public void PortLogTurnsDirectionMarksIntoTxAndRx() {
        string path = Write(
            "2014-03-05 09:24:01.712 ~38360144: nsp.x |Flush /dev/tac_comport COM1",
            "2014-03-05 09:24:02.000 >01 03 00 00",
            "2014-03-05 09:24:02.050 <01 03 02 00 01",
            "not a port line");
        var reader = new TraceLogReader(path);
        // The port lines are kept even though neither the filter nor "nsp.x" matches them, and the
        // Flush line and the unmatched last line produce no entries.
        Assert.True(reader.ReadTraceLog("nsp.pin.lon.comm.Log"));
        Assert.Equal(2, reader.TraceLogLines.Count);
        // ">" maps to WriteData TX and "<" to ReadData RX, with the port name COM1 taken from the
        // earlier Flush line. The double space is part of the expected text.
        Assert.Equal("WriteData TX on COM1:  01 03 00 00", reader.TraceLogLines[0].Content);
        Assert.Equal("ReadData RX on COM1:  01 03 02 00 01", reader.TraceLogLines[1].Content);
        // ".050" in the log becomes 50 milliseconds.
        Assert.Equal(new DateTime(2014, 3, 5, 9, 24, 2, 50), reader.TraceLogLines[1].TimeStamp);
    }

    [Fact]
    public void MissingFileFailsWithLastError() {
        var reader = new TraceLogReader(Path.Combine(Path.GetTempPath(), "no-such-trace.log"));
        // A missing file makes the call return false instead of throwing.
        Assert.False(reader.ReadTraceLog());
        Assert.StartsWith("Error: ", reader.LastError);
    }
}
