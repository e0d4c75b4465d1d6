using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>
    /// Helpers shared by the engine and the windows: sizes, Base64, the server's timestamp and GUID formats, trend
    /// table names and the texts of the event, alarm and trend codes.
    /// </summary>
    public class Functions
    {
        #region static

        /// <summary>A byte count as text, e.g. 1536 gives "1.5 KB".</summary>
        public static string lenToFileSize(long len)
        {
            string[] units = { "B", "KB", "MB", "GB", "TB" };
            double size = len;
            int unit = 0;
            while (Math.Abs(size) >= 1024 && unit < units.Length - 1)
            {
                size = size / 1024;
                unit++;
            }
            return size.ToString("0.##") + " " + units[unit];
        }

        /// <summary>A stored timestamp (microseconds since 1970 shifted left by 8 bits) as a UTC DateTime.</summary>
        public static DateTime DateTimeEvbetixToDateTime(string evbetixTime)
        {
            return Sqlite.DateTimeDb2DateTime(evbetixTime);
        }

        /// <summary>The inverse of DateTimeEvbetixToDateTime: a time as the stored number, in text.</summary>
        public static string DateTimeToDateTimeEvbetix(DateTime time)
        {
            long microseconds = (time.ToUniversalTime() - new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).Ticks / 10;
            return (microseconds << 8).ToString();
        }

        /// <summary>A stored 22-character Base64 GUID in its hyphenated hex form; "" for none, the input as is when it is no such GUID.</summary>
        public static string GuidB64ToGuidHex(string guid)
        {
            if (string.IsNullOrEmpty(guid))
            {
                return "";
            }
            try
            {
                return Sqlite.GuidDb2Guid(guid);
            }
            catch (Exception)
            {
                return guid;
            }
        }

        /// <summary>
        /// The trend.db table holding a log's samples: "t_" and the log's hex GUID, each character other than a
        /// letter or digit written as "_" and its two hex digits (the escaping of the event table's name).
        /// </summary>
        public static string TrendGuidToTableName(string guidHex)
        {
            StringBuilder sb = new StringBuilder("t_");
            foreach (char c in guidHex)
            {
                if (char.IsLetterOrDigit(c))
                {
                    sb.Append(c);
                }
                else
                {
                    sb.Append("_" + ((int)c).ToString("X2"));
                }
            }
            return sb.ToString();
        }

        /// <summary>The last part of a dotted type name, e.g. "trend.TLogMeter" gives "TLogMeter".</summary>
        public static string TypeNameToName(string typeName)
        {
            if (typeName == null)
            {
                return "";
            }
            return typeName.Substring(typeName.LastIndexOf('.') + 1);
        }

        public static bool isGuid(string value)
        {
            Guid g;
            return Guid.TryParse(value, out g);
        }

        public static string ModelFromFullPath(string fullPath)
        {
            return frmRepServers.ModelFromFullPath(fullPath);
        }

        /// <summary>The protocol code of a server connection: 0 http, 1 https, 2 tcp.</summary>
        public static string EnumNetCommunicationPort(string protocol)
        {
            switch (protocol)
            {
                case "0":
                    return "http";
                case "1":
                    return "https";
                case "2":
                    return "tcp";
                default:
                    return "unknown";
            }
        }

        public static string EnumSystemEventId(short id)
        {
            return EnumText(id, "Event ", "", "Server started", "Server stopped", "User logged on", "User logged off", "Backup", "Restore", "Upgrade", "Time changed");
        }

        public static string EnumSystemAlarmId(short id)
        {
            return EnumText(id, "Alarm ", "", "Communication lost", "Device offline", "Database full", "Log full", "Low memory");
        }

        public static string EnumAlarmState(short id)
        {
            return EnumText(id, "State ", "Normal", "Alarm", "Acknowledged", "Reset", "Fault", "Disabled");
        }

        public static string EnumTrendEventId(short id)
        {
            return EnumText(id, "Event ", "", "Log enabled", "Log disabled", "Log cleared", "Time changed", "Buffer full", "Value missing");
        }

        private static string EnumText(short id, string unknownPrefix, params string[] texts)
        {
            if (id >= 0 && id < texts.Length)
            {
                return texts[id];
            }
            return unknownPrefix + id;
        }

        /// <summary>"" for a text file; "zip", "gzip", "tar" or "bin" for those; the error text when the file can't be read.</summary>
        public static string FileTypeFromReadFileHeader(string path)
        {
            try
            {
                byte[] h = new byte[512];
                int n;
                using (FileStream fs = File.OpenRead(path))
                {
                    n = fs.Read(h, 0, h.Length);
                }
                if (n >= 4 && h[0] == 0x50 && h[1] == 0x4B && (h[2] == 3 || h[2] == 5 || h[2] == 7))
                {
                    return "zip";
                }
                if (n >= 2 && h[0] == 0x1F && h[1] == 0x8B)
                {
                    return "gzip";
                }
                if (n >= 262 && Encoding.ASCII.GetString(h, 257, 5) == "ustar")
                {
                    return "tar";
                }
                return Array.IndexOf(h, (byte)0, 0, n) >= 0 ? "bin" : "";
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        #endregion
        #region instance

        public string Base64Encode(string text)
        {
            return Convert.ToBase64String(Encoding.UTF8.GetBytes(text));
        }

        public string Base64Decode(string base64)
        {
            return Encoding.UTF8.GetString(Convert.FromBase64String(base64));
        }

        public bool isBase64(string text)
        {
            if (text == null || text.Length % 4 != 0 || !Regex.IsMatch(text, "^[A-Za-z0-9+/]*={0,2}$"))
            {
                return false;
            }
            try
            {
                Convert.FromBase64String(text);
                return true;
            }
            catch (FormatException)
            {
                return false;
            }
        }

        /// <summary>prefix + value + suffix of the local server's property of that name, or "" when it has none.</summary>
        public string GetLocalServer(EvbetixServerInfo serv, string name, string prefix, string suffix)
        {
            foreach (EvbetixPropertyDb p in serv.LocalServer ?? new List<EvbetixPropertyDb>())
            {
                if (p.Name == name)
                {
                    return prefix + p.Value + suffix;
                }
            }
            return "";
        }

        #endregion
    }
}
