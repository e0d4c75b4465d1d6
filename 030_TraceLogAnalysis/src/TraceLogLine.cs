using System;

namespace TraceLogAnalysis {
    /// <summary>
    /// Trace logs will have a time range, handle, and more lines. ex.
    /// "2014-03-05 09:24:01.712 ~38360144: <DEBUG> Modbus.ReadData field device FD148->has the bytes HEXSTRING	ascii"
    /// </summary>
    public class TraceLogLine {

        /// <summary>
        /// This is the moment the line was logged, parsed from its leading stamp. For port lines
        /// with no recognised stamp it is DateTime.MinValue.
        /// </summary>
        private DateTime timeStamp;
        public DateTime TimeStamp {
            get { return timeStamp; }
            set { timeStamp = value; }
        }

        /// <summary>
        /// This is the 1-based position of the line in the source file, counting lines that were
        /// skipped.
        /// </summary>
        private int lineNumber;
        public int LineNumber {
            get { return lineNumber; }
            set { lineNumber = value; }
        }

        /// <summary>
        /// For port log lines this holds a fixed placeholder rather than a real handle.
        /// </summary>
        private string handle;
        public string Handle {
            get { return handle; }
            set { handle = value; }
        }

        private string plugin;
        public string Plugin {
            get { return plugin; }
            set { plugin = value; }
        }

        private string content;
        public string Content {
            get { return content; }
            set { content = value; }
        }

    }
}
