using System;
using System.ComponentModel;
using System.Threading;
using System.Windows.Forms;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>
    /// A BackgroundWorker whose work can be stopped at once: Abort aborts the worker thread, and the run then
    /// completes as cancelled.
    /// </summary>
    public class AbortableBackgroundWorker : BackgroundWorker
    {
        private Thread workerThread;

        protected override void OnDoWork(DoWorkEventArgs e)
        {
            workerThread = Thread.CurrentThread;
            try
            {
                base.OnDoWork(e);
            }
            catch (ThreadAbortException)
            {
                e.Cancel = true;
                Thread.ResetAbort();
            }
            finally
            {
                workerThread = null;
            }
        }

        public void Abort()
        {
            Thread t = workerThread;
            if (t != null)
            {
                t.Abort();
            }
        }
    }

    /// <summary>
    /// What a worker hands to its ProgressChanged handler: a status text and the cursor and state to show, or the
    /// load check's position (Current of Servers).
    /// </summary>
    public class BgWorkReport
    {
        public enum ProgressStatus { Report }

        public string Message = "";
        public string Status = "";
        public Cursor Cursor = Cursors.WaitCursor;
        public bool IsWorking = true;
        public bool IsOk = false;
        public int PctDone;
        public int Servers;
        public int Current;
    }
}
