using System;
using System.Collections.Generic;
using System.IO;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>
    /// Values shared by the engine: line breaks, the temp folder, the debug log, and the settings of one load check
    /// (folder, mode, critical serial / version lists, encryption key) with its results (LoadReport, LastError).
    /// </summary>
    public class Global
    {
        public string nl = "\r\n";
        public string nl2 = "\r\n\r\n";
        public string tempPath = Path.GetTempPath();
        public string ErrorReportHeaderSplit = new string('-', 60);

        public string XbkPath = "";
        public bool customCheck = false;
        public List<string> SerialsCritical = new List<string>();
        public List<string> VersionsCritical = new List<string>();
        public List<string> VersionsCandidate = new List<string>();
        public string EncryptionKey = "";

        public string LastError = "";
        public string LoadReport = "";

        public void WriteDebug(string text)
        {
            System.Diagnostics.Debug.WriteLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + text);
        }
    }
}
