/*
 * Checks the three SQLite databases (configuration, event, trend) held in an XbkBackup and shows
 * one status line for each in a read-only text box. On load, Analyze greys out databases missing
 * from the backup. For a tar archive, one worker first extracts every single-file database, and
 * its completion handler then starts the per-database workers; for other archives those workers
 * start directly. Each per-database worker extracts its file if needed, checks it through a Sqlite
 * object and reports to one shared progress handler, using percentages 1, 2 and 3 as channel ids
 * and 0 for the combined extraction. Completion handlers set a details tooltip and then dispose
 * that database's Sqlite object.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Windows.Forms;

namespace EVBETIX_xbk_Analyzer
{
  public partial class frmSqlite : Form
  {
    /// <summary>
    /// Each is created on a worker thread only after its file has been extracted, so it stays null
    /// for a missing, split or unextracted database; the click handlers rely on that to return
    /// early.
    /// </summary>
    Sqlite sqlCfg = null;
    Sqlite sqlEvt = null;
    Sqlite sqlTrend = null;

    XbkBackup xbk;

    /// <summary>
    /// Hold error text captured by the workers; errAll is reset at the start of the combined
    /// extraction and decides whether its completion handler starts the per-database checks.
    /// </summary>
    string errCfg = "";
    string errEvt = "";
    string errTrend = "";
    string errAll = "";

    /// <summary>
    /// The backup is kept in xbk, which every worker and UI handler reads and updates.
    /// </summary>
    public frmSqlite(ref XbkBackup value)
    {
      InitializeComponent();
      xbk = value;
    }

    /// <summary>
    /// Paints a horizontal gradient instead of a flat fill.
    /// </summary>
    protected override void OnPaintBackground(PaintEventArgs e)
    {
      using (System.Drawing.Drawing2D.LinearGradientBrush brush = new System.Drawing.Drawing2D.LinearGradientBrush(this.ClientRectangle,
         ControlPaint.LightLight(this.BackColor), this.BackColor, System.Drawing.Drawing2D.LinearGradientMode.Horizontal))
      {
        // A triangular blend with focus 0 puts the ending colour (BackColor) at the left edge and
        // fades to the lightened colour at the right.
        brush.SetBlendTriangularShape(0.0f);
        e.Graphics.FillRectangle(brush, this.ClientRectangle);
      }
    }

    /// <summary>
    /// Starts the analysis as part of loading, so the status boxes are already filled in or
    /// updating when the form first appears.
    /// </summary>
    private void frmSqlite_Load(object sender, EventArgs e)
    {
      Analyze();
    }

    /// <summary>
    /// Opens the error dialog only for a configuration database that is in the backup, was checked,
    /// and either failed the basic check or failed the configuration check; an empty SqlError shows
    /// nothing.
    /// </summary>
    private void txtCnfg_Click(object sender, EventArgs e)
    {
      if (xbk == null || sqlCfg == null)
        return;

      if (xbk.HasConfiguration && (!sqlCfg.DbOk || !sqlCfg.DbCfgOk))
      {
        if (sqlCfg.SqlError != "")
        {
          frmSqliteError frm = new frmSqliteError(sqlCfg.SqlError, "configuration.db");
          frm.ShowDialog();
        }
      }
    }

    /// <summary>
    /// Unlike the configuration box, only a failed basic check (DbOk false) opens the dialog here.
    /// </summary>
    private void txtEvt_Click(object sender, EventArgs e)
    {
      if (xbk == null || sqlEvt == null)
        return;

      if (xbk.HasEvent && !sqlEvt.DbOk)
      {
        if (sqlEvt.SqlError != "")
        {
          frmSqliteError frm = new frmSqliteError(sqlEvt.SqlError, "event.db");
          frm.ShowDialog();
        }
      }
    }

    private void txtTrend_Click(object sender, EventArgs e)
    {
      if (xbk == null || sqlTrend == null)
        return;

      if (xbk.HasTrend && !sqlTrend.DbOk)
      {
        if (sqlTrend.SqlError != "")
        {
          frmSqliteError frm = new frmSqliteError(sqlTrend.SqlError, "trend.db");
          frm.ShowDialog();
        }
      }
    }

    /// <summary>
    /// Aborts any busy workers before disposing the Sqlite objects, so no check is still running
    /// against an object that is being released.
    /// </summary>
    protected override void OnFormClosing(FormClosingEventArgs e)
    {
      base.OnFormClosing(e);

      if (bgWorkDbAll != null && bgWorkDbAll.IsBusy)
      {
        bgWorkDbAll.Abort();
        bgWorkDbAll.Dispose();
      }

      if (bgWorkCfg != null && bgWorkCfg.IsBusy)
      {
        bgWorkCfg.Abort();
        bgWorkCfg.Dispose();
      }

      if (bgWorkEvt != null && bgWorkEvt.IsBusy)
      {
        bgWorkEvt.Abort();
        bgWorkEvt.Dispose();
      }

      if (bgWorkTrend != null && bgWorkTrend.IsBusy)
      {
        bgWorkTrend.Abort();
        bgWorkTrend.Dispose();
      }

      if (sqlCfg != null)
        sqlCfg.Dispose();
      if (sqlEvt != null)
        sqlEvt.Dispose();
      if (sqlTrend != null)
        sqlTrend.Dispose();

      // Releases the form's own resources and forces a collection after the databases are closed.
      Dispose();
      GC.Collect();
    }

    /// <summary>
    /// The idx values 1, 2 and 3 match the progress channel numbers for configuration, event and
    /// trend; any other value disposes nothing but still forces a collection. The field keeps its
    /// reference after Dispose.
    /// </summary>
    private void cleanUp(int idx)
    {
      switch (idx)
      {
        case 1:
          if (sqlCfg != null)
            sqlCfg.Dispose();
          break;
        case 2:
          if (sqlEvt != null)
            sqlEvt.Dispose();
          break;
        case 3:
          if (sqlTrend != null)
            sqlTrend.Dispose();
          break;
        default:
          break;
      }
      GC.Collect();
    }

    /// <summary>
    /// Boxes for databases absent from the backup get grey italic text, which later progress
    /// reports never overwrite because no worker runs for them.
    /// </summary>
    private void Analyze()
    {
      if (!xbk.HasConfiguration)
      {
        txtCnfg.Text = "Not included in backup";
        txtCnfg.ForeColor = System.Drawing.Color.Gray;
        txtCnfg.Font = new System.Drawing.Font(txtCnfg.Font, System.Drawing.FontStyle.Italic);
      }
      if (!xbk.HasEvent)
      {
        txtEvt.Text = "Not included in backup";
        txtEvt.ForeColor = System.Drawing.Color.Gray;
        txtEvt.Font = new System.Drawing.Font(txtEvt.Font, System.Drawing.FontStyle.Italic);
      }
      if (!xbk.HasTrend)
      {
        txtTrend.Text = "Not included in backup";
        txtTrend.ForeColor = System.Drawing.Color.Gray;
        txtTrend.Font = new System.Drawing.Font(txtTrend.Font, System.Drawing.FontStyle.Italic);
      }

      if (xbk.ArchiveType == "tar") // extract files first
      {
        // The per-database workers are started from bgWorkDbAll_RunWorkerCompleted, so they never
        // run alongside this combined extraction.
        bgWorkDbAll.RunWorkerAsync();
      }
      else
      {
        if (xbk.HasConfiguration)
          bgWorkCfg.RunWorkerAsync();
        if (xbk.HasEvent)
          bgWorkEvt.RunWorkerAsync();
        if (xbk.HasTrend)
          bgWorkTrend.RunWorkerAsync();
      }
    }

    /// <summary>
    /// Exceptions are caught into errAll, so this worker's completion event always arrives with a
    /// null Error and the handler reads errAll instead.
    /// </summary>
    private void bgWorkDbAll_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
    {
      try
      {
        errAll = "";
        // Channel 0 carries no report; the progress handler builds the initial text for all three
        // boxes from the path counts.
        bgWorkDbAll.ReportProgress(0);
        // Only databases stored as exactly one file and not yet extracted are listed; split
        // databases are left in the archive.
        List<string> exportfiles = new List<string>();
        if (xbk.PathConfiguration.Count == 1 && !xbk.IsExtractedConfiguration)
          exportfiles.Add(xbk.PathConfiguration[0]);
        if (xbk.PathEvent.Count == 1 && !xbk.IsExtractedEvent)
          exportfiles.Add(xbk.PathEvent[0]);
        if (xbk.PathTrend.Count == 1 && !xbk.IsExtractedTrend)
          exportfiles.Add(xbk.PathTrend[0]);

        xbk.ExtractFiles(exportfiles);
      }
      catch (Exception ex)
      {
        errAll = ex.Message;
      }
    }

    /// <summary>
    /// For a split database only the message is set and sent once at the end. Otherwise the steps
    /// are: extract if needed, check, and classify as error, warning or OK, each stage reported on
    /// channel 1.
    /// </summary>
    private void bgWorkCfg_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
    {
      BgWorkReport report = new BgWorkReport();
      try
      {
        if (xbk.HasConfiguration)
        {
          if (xbk.PathConfiguration.Count > 1)
            report.Message = "Db split in " + xbk.PathConfiguration.Count + " files - can't check - Size: " + Functions.lenToFileSize(xbk.SizeConfiguration);
          else
          {
            report.Message = "Extracting file - Size: " + Functions.lenToFileSize(xbk.SizeConfiguration);
            bgWorkCfg.ReportProgress(1, report);

            // After a tar pre-extraction, IsExtractedConfiguration is already true and this step
            // is skipped.
            if (!xbk.IsExtractedConfiguration) // in case it is one file
            {              
              // Extraction runs through xbkTmp, then the flag and real size are copied back onto
              // xbk, which the following step and the completion handler read.
              XbkBackup xbkTmp = xbk;
              xbkTmp.ExtractFiles(xbk.PathConfiguration);
              xbk.IsExtractedConfiguration = xbkTmp.IsExtractedConfiguration;
              xbk.SizeConfigurationReal = xbkTmp.SizeConfigurationReal;
              // On failure the report keeps the "Extraction error" text, and the analysis block
              // below is skipped because the flag is still false.
              if (!xbk.IsExtractedConfiguration)
              {
                report.Message = "Extraction error - Size: " + Functions.lenToFileSize(xbk.SizeConfiguration);
                errCfg = xbkTmp.ExtractResult;

                report.Cursor = Cursors.Help;
                report.IsWorking = false;
                report.IsOk = false;
              }
            }

            if (xbk.IsExtractedConfiguration)
            {
              report.Message = "Analyzing file...";
              bgWorkCfg.ReportProgress(1, report);

              // No separator is inserted between the work folder and the stored path, so the
              // folder string must already end with one. Only the configuration check is given the
              // backup itself.
              sqlCfg = new Sqlite(xbk.XbkWorkFolder + xbk.PathConfiguration[0], ref xbk);
              sqlCfg.DbCheck();
              // The detail and configuration checks run only on a database that passed the basic
              // check.
              if (sqlCfg.DbOk)
              {
                sqlCfg.DbInfoCheck();
                sqlCfg.ConfigurationDbCheck(true);
              }

              // Three outcomes in priority order: a failed basic check is an error, a failed
              // configuration check is a warning, otherwise OK. Both failures set the Help cursor,
              // which hints that the box can be clicked.
              if (!sqlCfg.DbOk)
              {
                report.Message = "Error - click for details - Size: " + Functions.lenToFileSize(xbk.SizeConfigurationReal);
                report.Cursor = Cursors.Help;
                report.IsWorking = false;
                report.IsOk = false;
              }
              else if (!sqlCfg.DbCfgOk)
              {
                report.Message = "Warning - click for details - Size: " + Functions.lenToFileSize(xbk.SizeConfigurationReal);
                report.Cursor = Cursors.Help;
                report.IsWorking = false;
                report.IsOk = false;
              }
              else
              {
                report.Message = "OK - Size: " + Functions.lenToFileSize(xbk.SizeConfigurationReal);
                report.Cursor = Cursors.Default;
                report.IsWorking = false;
                report.IsOk = true;
              }
            }
          }
          // Sends the last message set above. For example, with three configuration paths the box
          // reads "Db split in 3 files - can't check - Size: " plus the packed size.
          bgWorkCfg.ReportProgress(1, report);
        }
      }
      catch (Exception ex)
      {
        report.Message = "Error - click for details";
        errCfg = ex.Message;
        report.Cursor = Cursors.Help;
        report.IsWorking = false;
        report.IsOk = false;
        bgWorkCfg.ReportProgress(1, report);
      }
    }

    /// <summary>
    /// Same flow as the configuration worker on channel 2, without the configuration-specific check
    /// or a warning outcome.
    /// </summary>
    private void bgWorkEvt_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
    {
      BgWorkReport report = new BgWorkReport();
      try
      {
        if (xbk.HasEvent)
        {
          if (xbk.PathEvent.Count > 1)
            report.Message = "Db split in " + xbk.PathEvent.Count + " files - can't check - Size: " + Functions.lenToFileSize(xbk.SizeEvent);
          else
          {
            report.Message = "Extracting file - Size: " + Functions.lenToFileSize(xbk.SizeEvent);
            bgWorkEvt.ReportProgress(2, report);

            if (!xbk.IsExtractedEvent) // in case it is one file
            {
              XbkBackup xbkTmp = xbk;
              xbkTmp.ExtractFiles(xbk.PathEvent);
              xbk.IsExtractedEvent = xbkTmp.IsExtractedEvent;
              xbk.SizeEventReal = xbkTmp.SizeEventReal;
              if (!xbk.IsExtractedEvent)
              {
                report.Message = "Extraction error - Size: " + Functions.lenToFileSize(xbk.SizeEvent);
                errEvt = xbkTmp.ExtractResult;

                report.Cursor = Cursors.Help;
                report.IsWorking = false;
                report.IsOk = false;
              }
            }

            if (xbk.IsExtractedEvent)
            {
              report.Message = "Analyzing file...";
              bgWorkEvt.ReportProgress(2, report);

              sqlEvt = new Sqlite(xbk.XbkWorkFolder + xbk.PathEvent[0]);
              sqlEvt.DbCheck();
              // DbInfoCheck runs even when DbCheck failed; only DbOk decides between the error and
              // OK messages.
              sqlEvt.DbInfoCheck();

              if (!sqlEvt.DbOk)
              {
                report.Message = "Error - click for details - Size: " + Functions.lenToFileSize(xbk.SizeEventReal);
                report.Cursor = Cursors.Help;
                report.IsWorking = false;
                report.IsOk = false;
              }
              else
              {
                report.Message = "OK - Size: " + Functions.lenToFileSize(xbk.SizeEventReal);
                report.Cursor = Cursors.Default;
                report.IsWorking = false;
                report.IsOk = true;
              }
            }
          }
          bgWorkEvt.ReportProgress(2, report);
        }
      }
      catch (Exception ex)
      {
        report.Message = "Error - click for details";
        errEvt = ex.Message;
        report.Cursor = Cursors.Help;
        report.IsWorking = false;
        report.IsOk = false;
        bgWorkEvt.ReportProgress(2, report);
      }
    }

    /// <summary>
    /// Same flow as the event worker, reporting on channel 3.
    /// </summary>
    private void bgWorkTrend_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
    {
      BgWorkReport report = new BgWorkReport();
      try
      {
        if (xbk.HasTrend)
        {
          if (xbk.PathTrend.Count > 1)
            report.Message = "Db split in " + xbk.PathTrend.Count + " files - can't check - Size: " + Functions.lenToFileSize(xbk.SizeTrend);
          else
          {
            report.Message = "Extracting file - Size: " + Functions.lenToFileSize(xbk.SizeTrend);
            bgWorkTrend.ReportProgress(3, report);

            if (!xbk.IsExtractedTrend) // in case it is one file
            {              
              XbkBackup xbkTmp = xbk;
              xbkTmp.ExtractFiles(xbk.PathTrend);
              xbk.IsExtractedTrend = xbkTmp.IsExtractedTrend;
              xbk.SizeTrendReal = xbkTmp.SizeTrendReal;
              if (!xbk.IsExtractedTrend)
              {
                report.Message = "Extraction error - Size: " + Functions.lenToFileSize(xbk.SizeTrend);
                errTrend = xbkTmp.ExtractResult;

                report.Cursor = Cursors.Help;
                report.IsWorking = false;
                report.IsOk = false;
              }
            }

            if (xbk.IsExtractedTrend)
            {
              report.Message = "Analyzing file...";
              bgWorkTrend.ReportProgress(3, report);

              sqlTrend = new Sqlite(xbk.XbkWorkFolder + xbk.PathTrend[0]);
              sqlTrend.DbCheck();
              sqlTrend.DbInfoCheck();

              if (!sqlTrend.DbOk)
              {
                report.Message = "Error - click for details - Size: " + Functions.lenToFileSize(xbk.SizeTrendReal);
                report.Cursor = Cursors.Help;
                report.IsWorking = false;
                report.IsOk = false;
              }
              else
              {
                report.Message = "OK - Size: " + Functions.lenToFileSize(xbk.SizeTrendReal);
                report.Cursor = Cursors.Default;
                report.IsWorking = false;
                report.IsOk = true;
              }
            }
          }
          bgWorkTrend.ReportProgress(3, report);
        }
      }
      catch (Exception ex)
      {
        report.Message = "Error - click for details";
        errTrend = ex.Message;
        report.Cursor = Cursors.Help;
        report.IsWorking = false;
        report.IsOk = false;
        bgWorkTrend.ReportProgress(3, report);
      }
    }

    /// <summary>
    /// ProgressPercentage is used as a channel id, not a percentage: 0 is the combined extraction
    /// and 1, 2 and 3 are the three databases. This handler runs on the UI thread, so it is where
    /// the workers' text reaches the controls.
    /// </summary>
    private void bgWork_ProgressChanged(object sender, System.ComponentModel.ProgressChangedEventArgs e)
    {
      // A database with zero paths matches neither branch and keeps its "Not included in backup"
      // text.
      if (e.ProgressPercentage == 0)
      {
        if (xbk.PathConfiguration.Count > 1)
          txtCnfg.Text = "Db split in " + xbk.PathConfiguration.Count + " files - can't check - Size: " + Functions.lenToFileSize(xbk.SizeConfiguration);
        else if (xbk.PathConfiguration.Count == 1)
          txtCnfg.Text = "Extracting file - Size: " + Functions.lenToFileSize(xbk.SizeConfiguration);

        if (xbk.PathEvent.Count > 1)
          txtEvt.Text = "Db split in " + xbk.PathEvent.Count + " files - can't check - Size: " + Functions.lenToFileSize(xbk.SizeEvent);
        else if (xbk.PathEvent.Count == 1)
          txtEvt.Text = "Extracting file - Size: " + Functions.lenToFileSize(xbk.SizeEvent);

        if (xbk.PathTrend.Count > 1)
          txtTrend.Text = "Db split in " + xbk.PathTrend.Count + " files - can't check - Size: " + Functions.lenToFileSize(xbk.SizeTrend);
        else if (xbk.PathTrend.Count == 1)
          txtTrend.Text = "Extracting file - Size: " + Functions.lenToFileSize(xbk.SizeTrend);
      }
      else if (e.ProgressPercentage == 1)
      {
        // Only Message and Cursor are applied here; the report's IsWorking and IsOk values are not
        // used by this handler.
        BgWorkReport report = (BgWorkReport)e.UserState;
        txtCnfg.Text = report.Message;
        txtCnfg.Cursor = report.Cursor;
      }
      else if (e.ProgressPercentage == 2)
      {
        BgWorkReport report = (BgWorkReport)e.UserState;
        txtEvt.Text = report.Message;
        txtEvt.Cursor = report.Cursor;
      }
      else if (e.ProgressPercentage == 3)
      {
        BgWorkReport report = (BgWorkReport)e.UserState;
        txtTrend.Text = report.Message;
        txtTrend.Cursor = report.Cursor;
      }
    }

    /// <summary>
    /// If the combined extraction failed, nothing more starts and the boxes stay on their
    /// "Extracting" text.
    /// </summary>
    private void bgWorkDbAll_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
    {
      if (e.Error != null)
        MessageBox.Show(e.Error.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
      else if (e.Cancelled)
        return;
      else
      {
        if (errAll != "")
          MessageBox.Show(errAll, "Error extracting databases", MessageBoxButtons.OK, MessageBoxIcon.Error);
        else 
        {
          // Workers start only for single-file databases; split ones keep the text written on
          // channel 0 and are never checked.
          if (xbk.HasConfiguration && xbk.PathConfiguration.Count == 1)
            bgWorkCfg.RunWorkerAsync();
          if (xbk.HasEvent && xbk.PathEvent.Count == 1)
            bgWorkEvt.RunWorkerAsync();
          if (xbk.HasTrend && xbk.PathTrend.Count == 1)
            bgWorkTrend.RunWorkerAsync();
        }
      }
    }

    /// <summary>
    /// The tooltip reads sqlCfg before cleanUp(1) disposes it, so this order must be kept.
    /// </summary>
    private void bgWorkCfg_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
    {
      if (e.Error != null)
        MessageBox.Show(e.Error.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
      else if (e.Cancelled)
        return;
      else
      {
        // Skipped when extraction failed, because sqlCfg was then never created; cleanUp still
        // runs and tolerates the null.
        if (xbk.IsExtractedConfiguration)
        {
          ttInfo.SetToolTip(txtCnfg, "File: " + xbk.PathConfiguration[0] +
              "\r\nDatabase Size: " + Functions.lenToFileSize(xbk.SizeConfigurationReal) +
              "\r\nPage Size: " + sqlCfg.DbPageSize.ToString() +
              "\r\nJournal Mode: " + sqlCfg.DbJournal.ToString() +
              "\r\nTemp Store: " + sqlCfg.DbStore.ToString() +
              "\r\n\r\nDb OK: " + sqlCfg.DbOk.ToString());
        }

        cleanUp(1);
      }
    }

    /// <summary>
    /// Same steps as the configuration handler, for the event database, ending with cleanUp(2).
    /// </summary>
    private void bgWorkEvt_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
    {
      if (e.Error != null)
        MessageBox.Show(e.Error.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
      else if (e.Cancelled)
        return;
      else
      {
        if (xbk.IsExtractedEvent)
        {
          ttInfo.SetToolTip(txtEvt, "File: " + xbk.PathEvent[0] +
              "\r\nDatabase Size: " + Functions.lenToFileSize(xbk.SizeEventReal) +
              "\r\nPage Size: " + sqlEvt.DbPageSize.ToString() +
              "\r\nJournal Mode: " + sqlEvt.DbJournal.ToString() +
              "\r\nTemp Store: " + sqlEvt.DbStore.ToString() +
              "\r\n\r\nDb OK: " + sqlEvt.DbOk.ToString());
        }

        cleanUp(2);
      }
    }

    /// <summary>
    /// Same steps as the configuration handler, for the trend database, ending with cleanUp(3).
    /// </summary>
    private void bgWorkTrend_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
    {
      if (e.Error != null)
        MessageBox.Show(e.Error.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
      else if (e.Cancelled)
        return;
      else
      {
        if (xbk.IsExtractedTrend)
        {
          ttInfo.SetToolTip(txtTrend, "File: " + xbk.PathTrend[0] +
              "\r\nDatabase Size: " + Functions.lenToFileSize(xbk.SizeTrendReal) +
              "\r\nPage Size: " + sqlTrend.DbPageSize.ToString() +
              "\r\nJournal Mode: " + sqlTrend.DbJournal.ToString() +
              "\r\nTemp Store: " + sqlTrend.DbStore.ToString()  +
              "\r\n\r\nDb OK: " + sqlTrend.DbOk.ToString());
        }

        cleanUp(3);
      }
    }
  }
}
