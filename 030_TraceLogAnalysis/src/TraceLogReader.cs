/*
 * Reads a trace log file line by line into TraceLogLine objects, keeping only lines that parse and
 * pass an optional plugin filter. ReadTraceLog drives the loop: IncludeLine decides what to keep,
 * then ParseDateTime, GetHandle, GetPlugin and GetContent fill each entry. Once a port flush or
 * close marker line is seen, the isPortLog flag switches every helper to a port-traffic format
 * whose lines carry '<' (receive) or '>' (transmit) after the timestamp. Lines from the
 * CommonServerCore plugin also fill ServerType and ServerVersion.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;

namespace TraceLogAnalysis {
    /// <summary>
    /// Trace logs will have a time range, handle, and more lines. ex.
    /// "2014-03-05 09:24:01.712 ~38360144: <DEBUG> Modbus.ReadData field device FD148->has the bytes HEXSTRING	ascii
    /// </summary>
    public class TraceLogReader {
        private string filePath;
        public string FilePath {
            get { return filePath; }
        }
        /// <summary>
        /// Stays empty until ReadTraceLog fails, then holds the message, the line count reached and
        /// that line's text.
        /// </summary>
        private string lastError;
        public string LastError {
            get { return lastError; }
        }

        /// <summary>
        /// Null until ReadTraceLog runs; each call replaces it with a new list.
        /// </summary>
        private List<TraceLogLine> traceLogLines;
        public List<TraceLogLine> TraceLogLines {
            get { return traceLogLines; }
        }
        
        private string portName = "";
        /// <summary>
        /// Set by IncludeLine and never cleared here, so it holds for the rest of the file and for
        /// later calls on this reader.
        /// </summary>
        private bool isPortLog;
        private string portType = "";

        private string serverVersion = "";
        public string ServerVersion {
            get { return serverVersion; }
        }
        
        private string serverType = "";
        public string ServerType {
            get { return serverType; }
        }

        

        public TraceLogReader(string TraceLogFilePath) {
            filePath = TraceLogFilePath;
            lastError = "";
            
        }

        public bool ReadTraceLog(string PluginFilter = "") {
            int i = 0;
            string line = "";
            try {
                traceLogLines = new List<TraceLogLine>();
                using (StreamReader streamReader = new StreamReader(FilePath)) {
                    while ((line = streamReader.ReadLine()) != null) {
                        i = i + 1;
                        // Runs before IncludeLine, so a marker line that switches on port mode is
                        // still parsed under the previous mode here.
                        if (ParsableLine(line) && GetPlugin(line) == "nsp.csc.CommonServerCore") {
                            GetServerInfo(line);
                        }
                        if (IncludeLine(line, PluginFilter)) {
                            TraceLogLine traceLogLine = new TraceLogLine();
                            traceLogLine.TimeStamp = ParseDateTime(line);
                            // Counts every physical line read, skipped ones included, so it
                            // matches the line number in the file.
                            traceLogLine.LineNumber = i;
                            traceLogLine.Handle = GetHandle(line);
                            traceLogLine.Plugin = GetPlugin(line);
                            traceLogLine.Content = GetContent(line);
                            traceLogLines.Add(traceLogLine);
                        }
                    }
                }
                return true;
            }
            catch (Exception ex) {
                lastError = "Error: " + ex.Message + "\nItem Number: " + i.ToString() + "\nLine Content: " + line;
                return false;
            }
        }

        /// <summary>
        /// Takes the text between the first and second '=', trimmed; content "Type = X" gives
        /// serverType "X", and a Version line gets a "v" prefix.
        /// </summary>
        private void GetServerInfo(string line) {
            if (line.Contains("=")) {
                if (GetContent(line).StartsWith("Type")) {
                    serverType = line.Split('=')[1].Trim();
                }
                else if (GetContent(line).StartsWith("Version")) {
                    serverVersion = "v" + line.Split('=')[1].Trim();
                }
            }
        }

        /// <summary>
        /// A filter ending in "." matches any token starting with it, so "Modbus." keeps "
        /// Modbus.ReadData"; any other filter must appear as a whole space-delimited token. An
        /// empty filter keeps every parsable line.
        /// </summary>
        private bool IncludeLine(string line, string filter) {
            if (line.Contains(" |Flush /dev/tac_comport") || line.Contains(" |Close Port: ")) {
                isPortLog = true;
                // The port name is the last space-separated token of the marker line, which is
                // itself never kept.
                portName = line.Split(' ').Last();
                return false;
            } else {
                if (!ParsableLine(line)) {
                    return false;
                }
            }
            // In port mode, every parsable line is kept whatever the filter.
            if (isPortLog) {
                return true;
            }
            if (filter == "") {
                return true;
            }
            if (filter.EndsWith(".")) {
                if (line.Contains(" " + filter)) {
                    return true;
                }
            } else {
                if (line.Contains(" " + filter + " ")) {
                    return true;
                }
            }
            return false;
        }

        private bool ParsableLine(string line) {
            if (isPortLog) {
                if (line.Contains(" >") || line.Contains(" <")) {
                    // The first '<' or '>' must sit at index 24 (after a 23-character millisecond
                    // timestamp and a space) or at 55 (after a 30-character microsecond timestamp
                    // ending in " UTC").
                    if (line.IndexOf(">") == 24 || line.IndexOf("<") == 24) {
                        DateTime dateValue;
                        if (DateTime.TryParseExact(line.Substring(0, 23), "yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out dateValue)) {
                            return true;
                        }
                    }
                    else if (line.IndexOf(">") == 55 || line.IndexOf("<") == 55) {
                        DateTime dateValue;
                        if (DateTime.TryParseExact(line.Substring(0, 30), "yyyy-MM-dd HH:mm:ss.ffffff UTC", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out dateValue)) {
                            return true;
                        }
                    }
                }
                return false;
            }
            else {
                // Normal lines need at least 40 characters and four space-separated tokens, and
                // must not be rotation notices, before the first 23 characters are tried as a
                // timestamp.
                if (line.Length < 40) {
                    return false;
                }
                if (line.Contains(" Log file rotated ")) {
                    return false;
                }
                if (line.Contains(" log rotated")) {
                    return false;
                }
                if (line.Split(' ').Length < 4) {
                    return false;
                }
                DateTime dateValue;
                if (DateTime.TryParseExact(line.Substring(0, 23), "yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out dateValue)) {
                    return true;
                }
            }
            return false;
        }

        private DateTime ParseDateTime(string dateString) {
            if (isPortLog) {
                if (dateString.IndexOf(">") == 24 || dateString.IndexOf("<") == 24) {
                    dateString = dateString.Substring(0, 23);
                    return DateTime.ParseExact(dateString, "yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture);
                }
                else if (dateString.IndexOf(">") == 55 || dateString.IndexOf("<") == 55) {
                    dateString = dateString.Substring(0, 30);
                    return DateTime.ParseExact(dateString, "yyyy-MM-dd HH:mm:ss.ffffff UTC", System.Globalization.CultureInfo.InvariantCulture);
                }
                // Reached only for port lines with neither marker position, giving
                // DateTime.MinValue.
                return new DateTime();
            }
            dateString = dateString.Substring(0, 23);
            return DateTime.ParseExact(dateString, "yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture);
        }
        private string GetHandle(string line) {
            if (isPortLog){
                return "[0123456789]";
            }
            // Tokens 0 and 1 are the date and time, so the third token is the handle and the
            // fourth is the plugin.
            return line.Split(' ')[2];
        }
        private string GetPlugin(string line) {
            if (isPortLog) {
                // The first direction seen fixes portType for the rest of the file.
                if (portType == "") {
                    if (line.Contains('<')) {
                            portType = portType + "PortLogSlaveDevice";
                    } else if (line.Contains('>')) {
                            portType = portType + "PortLogMasterNetwork";
                    }
                }
                return portType;
            }
            return line.Split(' ')[3];
        }
        private string GetContent(string line) {
            if (isPortLog) {
                if (line.Contains('<')) {
                    if (portType == "") {
                        portType = "SlaveNetwork";
                    }
                    // Everything after the last '<' is taken as the received payload.
                    return "ReadData RX on " + portName + ":  " + line.Split('<').Last().Trim();
                } else if (line.Contains('>')) {
                    if (portType == "") {
                        portType = "MasterNetwork";
                    }
                    return "WriteData TX on " + portName + ":  " + line.Split('>').Last().Trim();
                }
                return "NA";
            }
            string plugin = GetPlugin(line);
            int pos = line.IndexOf(plugin);
            // Content starts one character past the plugin's first occurrence; for "... ~38360144:
            // <DEBUG> Modbus.ReadData ..." the plugin is "<DEBUG>" and content begins at
            // "Modbus.ReadData". Math.Min yields an empty string when the plugin ends the line.
            return line.Substring(Math.Min(pos + plugin.Length + 1, line.Length));
        }
    }
}
