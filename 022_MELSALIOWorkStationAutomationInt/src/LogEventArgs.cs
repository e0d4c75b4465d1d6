using System;

namespace MELSALIO.WorkStation.Automation.Interface
{
    /// <summary>
    /// One line of the <see cref="AutomationClient.Logger"/> event.
    /// </summary>
    public class LogEventArgs : EventArgs
    {
        public LogEventArgs(bool failed, string message)
        {
            Failed = failed;
            Message = message;
        }

        public bool Failed { get; }

        public string Message { get; }
    }
}
