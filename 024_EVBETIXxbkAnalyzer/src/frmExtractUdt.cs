/*
 * Lists the UDT files held in a backup's configuration database and writes the chosen ones out to
 * a folder. On load, one background worker extracts and queries the SQLite configuration and
 * stores the file list and the document file-name properties in fields. Its completion handler
 * builds a DataTable from that list and binds it to the grid through a BindingSource. The
 * checkboxes and the quick-filter box rebuild the BindingSource filter, and the working flag stops
 * them from doing so while a rebuild runs. Extract asks for a target folder, then starts a second
 * worker that extracts the selected rows' files and converts each one according to its type name.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;
using System.Windows.Forms;
using EVBETIX_xbk_Analyzer.Properties;


namespace EVBETIX_xbk_Analyzer
{
    public partial class frmExtractUdt : Form
    {
        private Global v = new Global();
        private XbkBackup xbk;
        private Sqlite sqlCfg;
        /// <summary>
        /// Set by the configuration worker only when the UDT query succeeds; PaintResult builds
        /// nothing while it is null.
        /// </summary>
        private List<EvbetixPropertyDb> udtFilesDb;
		/// <summary>
		/// Property rows read together with udtFilesDb; GetFileExtension searches them by object
		/// path to find a document's original file name.
		/// </summary>
		private List<EvbetixPropertyDb> docFileNames;
		private Image imgTgml = Resources.TGML;
		private Image imgMenta = Resources.Menta;
		private Image imgScriptProgram = Resources.ScriptProgram;
		private Image imgScriptFunction = Resources.ScriptFunction;
		private Image imgXenta_FunctionBlock = Resources.Xenta_FunctionBlock;
		private Image imgValueMissing = Resources.ValueMissing;
		private Image imgLon = Resources.LON;
		private Image imgVsd = Resources.VSD;
		private Image imgDoc = Resources.Document;
        private Image imgScriptProgramMpx = Resources.bacnet_ScriptProgram;
        private Image imgScriptFunctionMpx = Resources.bacnet_ScriptFunction;
        private Image imgFunctionBlockProgramMpx = Resources.bacnet_FunctionBlockProgram;
        /// <summary>
        /// Created once by CreateDataTable and then cleared and refilled, so the grid columns made
        /// for it survive later reports.
        /// </summary>
        private DataTable dt;
		private BindingSource bs;
		/// <summary>
		/// Widths for the icon, Base, Path and Type Name columns, in grid order; SaveDataGridSizes
		/// keeps them across rebuilds and ResizeDataGrid applies them.
		/// </summary>
		private int col00, col01, col02, col03;
		/// <summary>
		/// First visible row index saved before a rebuild and restored after it; -1 means nothing
		/// to restore.
		/// </summary>
		private int selIdx = -1;
        /// <summary>
        /// True while a report or filter rebuild is in progress; filterChanged and the Toggle link
        /// ignore input while it is set.
        /// </summary>
        private bool working;


        /// <summary>
        /// The ref parameter is only copied into xbk, so this form works on the caller's backup
        /// object rather than a copy of it.
        /// </summary>
        public frmExtractUdt(ref XbkBackup value)
        {
            InitializeComponent();
            xbk = value;
        }


        protected override void OnPaintBackground(PaintEventArgs e)
        {
            // A LinearGradientBrush cannot be built on a zero-width or zero-height rectangle,
            // which a minimised window has, so painting is skipped then.
            Rectangle clientRectangle = ClientRectangle;
            if (clientRectangle.Height != 0 && ClientRectangle.Width != 0)
            {
                using (var br = new LinearGradientBrush(ClientRectangle, ControlPaint.LightLight(BackColor), BackColor, LinearGradientMode.Horizontal))
                {
                    // A focus of 0 puts the brush's end colour, the plain BackColor, at the left
                    // edge and fades to the lightened tone at the right.
                    br.SetBlendTriangularShape(0f);
                    e.Graphics.FillRectangle(br, ClientRectangle);
                }
            }
        }


        /// <summary>
        /// Hooks the handlers the designer does not wire and then starts the report at once, so the
        /// grid fills without any user action.
        /// </summary>
        private void frmExtractTgml_Load(object sender, EventArgs e)
        {
            dgv.SelectionChanged += new EventHandler(dgv_SelectionChanged);
            this.KeyDown += new KeyEventHandler(frmExtractUdt_KeyDown);

            // Fixes the designer size as the smallest the window may be resized to.
            MinimumSize = Size;

            GenerateReport();
        }


        /// <summary>
        /// F7 shows or hides the Type Name column; the designer's KeyPreview lets the form see the
        /// key even when a child control has focus.
        /// </summary>
        private void frmExtractUdt_KeyDown(object sender, KeyEventArgs e)
        {
            // The column only has this name after data is bound (the designer column is named
            // colTypeName), so the null check covers a key press before the first report.
            if (e.KeyCode == Keys.F7 && dgv.Columns["Type Name"] != null)
            {
                dgv.Columns["Type Name"].Visible = !dgv.Columns["Type Name"].Visible;
            }
        }


        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            base.OnFormClosing(e);

            // Only the configuration worker is aborted here; the form is then disposed and a
            // collection forced.
            if (bgWorkCfg != null)
            {
                if (bgWorkCfg.IsBusy)
                {
                    bgWorkCfg.Abort();
                    bgWorkCfg.Dispose();
                }
            }

            this.Dispose();

            GC.Collect();
        }


        /// <summary>
        /// Index 1 releases the SQLite handle after its results have been copied into fields; any
        /// other index only forces a collection.
        /// </summary>
        private void cleanUp(int idx)
        {
            switch (idx)
            {
                case 1:
                    if (sqlCfg != null)
                    {
                        sqlCfg.Dispose();
                    }
                    break;
                default:
                    break;
            }

            GC.Collect();
        }


        #region ***** footer controls *****

        /// <summary>
        /// Prepares the grid for a fresh load and starts the configuration worker; working stays
        /// true until PaintResult or SetFilter clears it.
        /// </summary>
        private void GenerateReport()
        {
            // Saves column widths before the data source is dropped; on the first call
            // CreateDataTable replaces them with its own defaults because dt is still null.
            SaveDataGridSizes();
            ResetFilter();
            dgv.DataSource = null;
            selIdx = -1;
            working = true;

            bgWorkCfg.RunWorkerAsync();
        }


        /// <summary>
        /// Runs on the worker thread and passes status text to bgWork_ProgressChanged on channel 1;
        /// results go into fields that the completion handler reads on the UI thread.
        /// </summary>
        private void bgWorkCfg_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                // With no configuration in the backup nothing is reported, udtFilesDb stays null
                // and the grid stays empty.
                if (xbk.HasConfiguration)
                {
                    // get UDT files from configuration

                    BgWorkReport bg = new BgWorkReport();

                    // A database split over several files is not opened; only the message is set,
                    // and it is reported at the end of this block.
                    if (xbk.PathConfiguration.Count > 1)
                    {
                        bg.Message = "Db split in " + xbk.PathConfiguration.Count + " files - can't check - Size: " + Functions.lenToFileSize(xbk.SizeConfiguration);
                    }
                    else
                    {
                        bg.Message = "Extracting file - Size: " + Functions.lenToFileSize(xbk.SizeConfiguration);
                        bgWorkCfg.ReportProgress(1, bg);

                        // Extraction runs only once per backup; after it the extracted flag is
                        // checked again, since extraction may fail and leave an explanation in
                        // ExtractResult.
                        if (!xbk.IsExtractedConfiguration)
                        {
                            xbk.ExtractFiles(xbk.PathConfiguration);
                        }

                        bg.Message = "Reading from database...";
                        bgWorkCfg.ReportProgress(1, bg);

                        if (xbk.IsExtractedConfiguration)
                        {
                            // The database path is the work folder joined with the single
                            // configuration entry, with no separator added here.
                            sqlCfg = new Sqlite(xbk.XbkWorkFolder + xbk.PathConfiguration[0]);
                            // The first argument is a quoted, comma-separated list of exact type
                            // names, the same names that GetImage, SetFilter and the extract
                            // switch know; the later arguments are quoted LIKE patterns passed
                            // through unchanged.
                            bool rslt = sqlCfg.QueryUdtFiles("'tgml.TGML'," +
                                                             "'menta.Program'," +
                                                             "'script.Program'," +
                                                             "'script.Function'," +
                                                             "'lon.devicetemplates.EmptyXenta'," +
                                                             "'lon2.devicetemplates.EmptyXenta'," +
                                                             "'bacnet.b3.script.Program'," +
                                                             "'bacnet.b3.script.Function'," +
                                                             "'lon.network.DeviceTemplate'," +
                                                             "'lon2.network.DeviceTemplate'," +
                                                             "'document.document'," +
                                                             "'bacnet.mpx.program.script.Function'," +
                                                             "'bacnet.mpx.program.script.Program'," +
                                                             "'bacnet.mpx.program.fb.Program'," +
                                                             "'infinity.infinet.script.Program'," +
                                                             "'infinity.infinet.script.Function'"
                                                           , "'iaseries.%'"
                                                           , "'private.%'"
                                                           , "'udt.%'"
                                                           , "'public.%'");

                            if (!rslt)
                            {
                                bg.Message = "Error reading database...";
                                bg.Cursor = Cursors.Help;
                                bg.IsWorking = false;
                                bg.IsOk = false;
                            }
                            else
                            {
                                bg.Message = "UDT files read";
                                bg.Cursor = Cursors.Default;
                                bg.IsWorking = false;
                                bg.IsOk = true;

                                // Keeps the query's result list so it can still be read after
                                // cleanUp(1) disposes the database.
                                udtFilesDb = sqlCfg.UDTFiles;

                                // Servers with a major version below 2 keep the document file name
                                // under the property FileName, and later ones under FileName2; the
                                // rows fetched either way end up in docFileNames.
                                if( xbk.ServerVersionMajor < 2 )
                                {
                                    sqlCfg.QueryProperties("FileName");
                                }
                                else
                                {
                                    sqlCfg.QueryProperties("FileName2"); 
                                }

                                docFileNames = sqlCfg.Properties;
                            }
                        }
                        else
                        {
                            bg.Message = xbk.ExtractResult;
                            bg.Cursor = Cursors.Help;
                            bg.IsWorking = false;
                            bg.IsOk = false;
                        }
                    }

                    // This single report carries the final state of every branch, whether split,
                    // failed, or read.
                    bgWorkCfg.ReportProgress(1, bg);
                }
            }
            catch (Exception ex)
            {
                // Any failure while reading ends the worker without a final report. The error is
                // passed on to the completion handler, which shows it.
                Console.WriteLine(ex.Message);
                // Rethrowing lets the worker finish with Error set, so
                // bgWorkCfg_RunWorkerCompleted shows the full exception.
                throw;
            }
        }


        /// <summary>
        /// Builds one UdtFile per selected row, extracts all of their files with a single
        /// ExtractFiles call, then converts them one by one. Reports use channel 2, so a failure
        /// opens a dialog from the progress handler.
        /// </summary>
        private void bgWorkUdt_DoWork(object sender, DoWorkEventArgs e)
        {
            BgWorkReport bg = new BgWorkReport();
            List<string> udtFiles = new List<string>();
            List<UdtFile> arch = new List<UdtFile>();

            // Index of the file being converted, used by the catch block to name it; it stays -1
            // if the failure happens while collecting rows or extracting.
            int current = -1;

            try
            {
                bg.Message = "Extracting files...";
                bgWorkUdt.ReportProgress(2, bg);

                // Cells 1 to 3 hold Base, Path and Type Name in the DataTable column order; cell 0
                // is the icon.
                for (int r = 0; r < dgv.SelectedRows.Count; r++)
                {
                    string base_     = Convert.ToString(dgv.SelectedRows[r].Cells[1].Value);
                    string path      = Convert.ToString(dgv.SelectedRows[r].Cells[2].Value);
                    string typeName  = Convert.ToString(dgv.SelectedRows[r].Cells[3].Value);

                    UdtFile oUdt = new UdtFile(xbk.PrivatePath, xbk.PublicPath, xbk.XbkWorkFolder, path, base_, typeName);

                    arch.Add(oUdt);
                    udtFiles.Add(oUdt.UdtFileName);
                }

                xbk.ExtractFiles(udtFiles);

                for (int i = 0; i < arch.Count; i++)
                {
                    current = i;
                    bg.Message = "Converting " + (i + 1) + "/" + arch.Count;
                    bgWorkUdt.ReportProgress(2, bg);

                    // Files that did not come out of the backup are counted instead of converted.
                    // PctDone serves as that count here, not as a percentage.
                    if (System.IO.File.Exists(xbk.XbkWorkFolder + arch[i].UdtFileName))
                    {
                        // The UDT work folder is cleared before and after each conversion, so no
                        // leftover output from an earlier run mixes with this one.
                        if (System.IO.Directory.Exists(arch[i].UdtWorkFolder)) System.IO.Directory.Delete(arch[i].UdtWorkFolder, true);

                        // Chooses the output extension by the row's Base type; a type with no case
                        // here is extracted but nothing is written for it.
                        switch (arch[i].EvbetixType)
                        {
                            case "tgml.TGML": arch[i].WriteFile(dlgFolder.SelectedPath, 0, "tgml"); break;
                            case "menta.Program": arch[i].WriteFile(dlgFolder.SelectedPath, 0, "aut"); break;

                            case "lon.devicetemplates.EmptyXenta": arch[i].WriteFile(dlgFolder.SelectedPath, 0, "mta"); break;
                            case "lon2.devicetemplates.EmptyXenta": arch[i].WriteFile(dlgFolder.SelectedPath, 0, "mta"); break;

                            case "script.Program": arch[i].WriteFile(dlgFolder.SelectedPath, 1, "txt"); break;
                            case "script.Function": arch[i].WriteFile(dlgFolder.SelectedPath, 1, "txt"); break;

                            case "bacnet.b3.script.Program": arch[i].WriteFile(dlgFolder.SelectedPath, 1, "txt"); break;
                            case "bacnet.b3.script.Function": arch[i].WriteFile(dlgFolder.SelectedPath, 1, "txt"); break;

                            case "lon.network.DeviceTemplate": arch[i].WriteFile(dlgFolder.SelectedPath, 0, "xif"); break;
                            case "lon2.network.DeviceTemplate": arch[i].WriteFile(dlgFolder.SelectedPath, 0, "xif"); break;

                            case "iaseries.lon": arch[i].WriteFile(dlgFolder.SelectedPath, 0, "vsd"); break;
                            case "iaseries.bacnet": arch[i].WriteFile(dlgFolder.SelectedPath, 0, "vsd"); break;

                            // Documents keep their original extension, looked up by object path;
                            // for example a stored name ending in .pdf gives "pdf".
                            case "document.document": arch[i].WriteFile(dlgFolder.SelectedPath, 0, GetFileExtension(arch[i].EvbetixPath)); break;

                            case "bacnet.mpx.program.script.Program": arch[i].WriteFile(dlgFolder.SelectedPath, 0, "txt"); break;
                            case "bacnet.mpx.program.script.Function": arch[i].WriteFile(dlgFolder.SelectedPath, 0, "txt"); break;

                            case "bacnet.mpx.program.fb.Program": arch[i].WriteFile(dlgFolder.SelectedPath, 0, "aut"); break;

                            case "infinity.infinet.script.Program": arch[i].WriteFile(dlgFolder.SelectedPath, 1, "txt"); break;
                            case "infinity.infinet.script.Function": arch[i].WriteFile(dlgFolder.SelectedPath, 1, "txt"); break;

                        }

                        if (System.IO.Directory.Exists(arch[i].UdtWorkFolder)) System.IO.Directory.Delete(arch[i].UdtWorkFolder, true);
                    }
                    else
                    {
                        bg.PctDone++;
                        Console.WriteLine(arch[i].UdtFileName);
                    }
                }

                // For example, 2 missing out of 5 selected gives "Files extracted - 2/5 files not
                // found".
                if (bg.PctDone > 0)
                {
                    bg.Message = "Files extracted - " + bg.PctDone + "/" + arch.Count + " files not found";
                }
                else
                {
                    bg.Message = "All files extracted";
                }
                bg.IsWorking = false;
                bg.IsOk = true;
                bgWorkUdt.ReportProgress(2, bg);
            }
            catch (Exception ex)
            {
                // With an index the message shows the object path and the file name ahead of the
                // error text; otherwise it shows only the error text.
                if (current >= 0)
                {
                    bg.Message = "Path: " + arch[current].EvbetixPath + v.nl + "File: " + arch[current].UdtFileName + v.nl + v.nl + ex.Message;
                }
                else
                {
                    bg.Message = ex.Message;
                }
                bg.IsOk = false;
                bg.IsWorking = false;
                // The exception is handled here, so the completion handler sees no Error and
                // re-enables the controls.
                bgWorkUdt.ReportProgress(2, bg);
            }
        }


        /// <summary>
        /// Shared by both workers, which are told apart by the ProgressPercentage value used as a
        /// channel. Channel 1 only updates the status text; channel 2 also shows a dialog for a
        /// report that is finished and not OK.
        /// </summary>
        private void bgWork_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            if (e.ProgressPercentage == 1)
            {
                BgWorkReport bg = (BgWorkReport)e.UserState;
                lblStatus.Text = bg.Message;
            }

            if (e.ProgressPercentage == 2)
            {
                BgWorkReport bg = (BgWorkReport)e.UserState;

                if (!bg.IsWorking && !bg.IsOk)
                {
                    MessageBox.Show(bg.Message, "Error handling files", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    lblStatus.Text = "Error handling files...";
                }
                else
                {
                    lblStatus.Text = bg.Message;
                }
            }
        }


        /// <summary>
        /// Cancellation leaves the grid and controls as they are. Success first releases the
        /// database and then builds the table from the copied lists.
        /// </summary>
        private void bgWorkCfg_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                lblStatus.Text = "Error reading database...";
                MessageBox.Show(e.Error.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            else if (e.Cancelled == true)
            {
                return;
            }
            else
            {
                cleanUp(1);
                PaintResult();
            }
        }


        /// <summary>
        /// Both success and cancellation re-enable the controls; after an Error the dialog is shown
        /// and they stay disabled.
        /// </summary>
        private void bgWorkUdt_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                MessageBox.Show(e.Error.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            else if (e.Cancelled == true)
            {
                EnblDisabl(true);
                return;
            }
            else
            {
                EnblDisabl(true);
            }
        }


        /// <summary>
        /// Builds the rows from udtFilesDb, then rebinds, refilters, resizes and restores the
        /// scroll position. Controls are disabled during the build and Refresh() lets the status
        /// text show before the long loop starts.
        /// </summary>
        private void PaintResult()
        {
            if (udtFilesDb != null)
            {
				EnblDisabl(false);
				// The scroll position is saved only when rows exist, because reading it from an
				// empty grid gives nothing useful to restore.
				if (dgv.DataSource != null && dgv.Rows.Count > 0) selIdx = dgv.FirstDisplayedScrollingRowIndex;
				bs.DataSource = null;

				lblStatus.Text = "Building table...";
				Refresh();
                CreateDataTable();

                foreach (var item in udtFilesDb)
                {
                    // The icon is stored as bytes because the first column is typed Byte[], which
                    // the image column can display.
                    dt.Rows.Add(ImageToByte(GetImage(item.Base)), item.Base, item.Path, item.TypeName);
                }

				lblStatus.Text = "Rendering result...";
				Refresh();

				bs.DataSource = dt.DefaultView;
				SetFilter();
				dgv.DataSource = bs;
				ResizeDataGrid();
                dgv.ClearSelection();
				lblStatus.Text = GetSummary();
				// The saved index is applied only when rows exist and one was saved.
				if (dgv.DataSource != null && dgv.Rows.Count > 0 && selIdx > -1) dgv.FirstDisplayedScrollingRowIndex = selIdx;

				EnblDisabl(true);
				working = false;

			}
        }


		/// <summary>
		/// On the first call the grid's designer columns are replaced by a single image column, the
		/// DataTable schema is created and the default widths are set; later calls only empty the
		/// rows.
		/// </summary>
		private void CreateDataTable()
		{
			if (dt == null)
			{
				dgv.Columns.Clear();
				// Mono generates no column for a Byte[] field, so the icon column is made here.
				dgv.Columns.Add(new DataGridViewImageColumn { Name = " ", DataPropertyName = " " });
				dt = new DataTable();
				// Type.GetType("System.Byte[]") resolves to byte[], the type that ImageToByte
				// produces.
				dt.Columns.Add(" ", Type.GetType("System.Byte[]"));
				dt.Columns.Add("Base", Type.GetType("System.String"));
				dt.Columns.Add("Path", Type.GetType("System.String"));
				dt.Columns.Add("Type Name", Type.GetType("System.String"));
				col00 = 20;
				col01 = 5;
				col02 = 500;
				col03 = 100;
			}
			else
			{
				dt.Rows.Clear();
			}
		}


		/// <summary>
		/// Nothing is saved if the grid has no columns, so the previous values in col00 to col03
		/// are kept.
		/// </summary>
		private void SaveDataGridSizes()
		{
			if (dgv.Columns.Count > 0)
			{
				col00 = dgv.Columns[0].Width;
				col01 = dgv.Columns[1].Width;
				col02 = dgv.Columns[2].Width;
				col03 = dgv.Columns[3].Width;
			}
		}


		/// <summary>
		/// Shows only the icon and Path columns. Path and Type Name fill the spare width with
		/// weights 100 and 50, so Path gets twice Type Name's share while both are shown.
		/// </summary>
		private void ResizeDataGrid()
		{
			DataGridViewColumnSortMode none = DataGridViewColumnSortMode.NotSortable;
			DataGridViewColumnSortMode smart = DataGridViewColumnSortMode.Automatic;
			DataGridViewTriState resizeValid = DataGridViewTriState.True;
			DataGridViewTriState resizeInvalid = DataGridViewTriState.False;
			DataGridViewContentAlignment left = DataGridViewContentAlignment.MiddleLeft;
			DataGridViewContentAlignment center = DataGridViewContentAlignment.MiddleCenter;
			DataGridViewAutoSizeColumnMode fill = DataGridViewAutoSizeColumnMode.Fill;
			DataGridViewAutoSizeColumnMode none_ = DataGridViewAutoSizeColumnMode.None;

			SetColumn(" ", none, resizeInvalid, col00, center, true, none_, 1);
			SetColumn("Base", none, resizeInvalid, col01, left, false, none_, 1);
			SetColumn("Path", smart, resizeValid, col02, left, true, fill, 100);
			SetColumn("Type Name", smart, resizeValid, col03, left, false, fill, 50);
		}


		/// <summary>
		/// The width is used as the minimum width as well, so a column cannot be dragged narrower
		/// than the saved or default width.
		/// </summary>
		private void SetColumn(string Column, DataGridViewColumnSortMode SortMode, DataGridViewTriState Resizable, int Width, DataGridViewContentAlignment Alignment, bool Visible, DataGridViewAutoSizeColumnMode SizeMode, float Weigth = 100f)
		{
			DataGridViewColumn oCol = dgv.Columns[Column];
			oCol.SortMode = SortMode;
			oCol.Resizable = Resizable;
			oCol.MinimumWidth = Width;
			oCol.Width = Width;
			oCol.DefaultCellStyle.Alignment = Alignment;
			oCol.Visible = Visible;
			oCol.AutoSizeMode = SizeMode;
			oCol.FillWeight = Weigth;
		}


		/// <summary>
		/// Builds a DataView filter of the form "[Base] in (...)" from the ticked boxes, ANDed with
		/// a Path LIKE test when the quick filter has text. It also clears working and re-enables
		/// the controls.
		/// </summary>
		public void SetFilter()
		{
			// Without a binding source there is nothing to filter; the flag and controls are still
			// released so the form does not stay locked.
			if (bs == null)
			{
				EnblDisabl( true );
				working = false;
				return;
			}

			string filter = "";

			if (chkTgml.Checked) filter += "'tgml.TGML',";
			if (chkFB.Checked) filter += "'menta.Program',";
			if (chkScript.Checked) filter += "'script.Program',";
			if (chkFunction.Checked) filter += "'script.Function',";
			// Some boxes cover two type names, for example both EmptyXenta template variants.
			if (chkMta.Checked) filter += "'lon.devicetemplates.EmptyXenta','lon2.devicetemplates.EmptyXenta',";
			if (chkb3Script.Checked) filter += "'bacnet.b3.script.Program',";
			if (chkb3Function.Checked) filter += "'bacnet.b3.script.Function',";
			if (chkXif.Checked) filter += "'lon.network.DeviceTemplate','lon2.network.DeviceTemplate',";
			if (chkWpt.Checked) filter += "'iaseries.lon','iaseries.bacnet',";
			if (chkDoc.Checked) filter += "'document.document',";
			if (chkMpxScript.Checked) filter += "'bacnet.mpx.program.script.Program',";
            if (chkMpxFunction.Checked) filter += "'bacnet.mpx.program.script.Function',";
            if (chkMpxFb.Checked) filter += "'bacnet.mpx.program.fb.Program',";
            if (chkInfinetScript.Checked) filter += "'infinity.infinet.script.Program',";
            if (chkInfinetFunction.Checked) filter += "'infinity.infinet.script.Function',";

			// Removes the trailing comma left by the last ticked box, for example
			// "'tgml.TGML','menta.Program'," becomes "'tgml.TGML','menta.Program'".
			filter = filter.Trim(new char[] { ',' });

			if (filter == "")
			{
				// An IN list cannot be empty, so a value that is none of the known type names
				// stands in for it; with no box ticked, no row of these types passes.
				filter = "[Base] in ('###')";
			}
			else
			{
				filter = "[Base] in (" + filter + ")";
			}

			if (txtFilter.Text != "")
			{
				// The typed text is escaped and wrapped in % so it matches anywhere in the path.
				filter += " and [Path] like '%" + EscapeLikeValue(txtFilter.Text) + "%'";
			}


			bs.Filter = filter;
			lblStatus.Text = GetSummary();

			EnblDisabl( true );
			working = false;
		}


		/// <summary>
		/// Escapes text for a DataColumn LIKE expression: quotes are doubled and the wildcard and
		/// bracket characters are wrapped in brackets. For example "it's 50%" becomes "it''s
		/// 50[%]".
		/// </summary>
		private static string EscapeLikeValue(string value)
		{
			StringBuilder sb = new StringBuilder(value.Length);
			foreach (char c in value)
			{
				switch (c)
				{
					case '\'':
						sb.Append("''");
						break;
					case '*':
					case '%':
					case '[':
					case ']':
						sb.Append('[').Append(c).Append(']');
						break;
					default:
						sb.Append(c);
						break;
				}
			}
			return sb.ToString();
		}


        /// <summary>
        /// Clears any row filter left on the table view and starts a new, unbound BindingSource
        /// that PaintResult binds later.
        /// </summary>
        private void ResetFilter()
        {
			if (dt != null) dt.DefaultView.RowFilter = "";
			bs = null;
			bs = new BindingSource();
        }

		/// <summary>
		/// Uses ImageConverter to turn a Resources image into the byte array stored in the icon
		/// column.
		/// </summary>
		public static byte[] ImageToByte(Image x)
		{
			ImageConverter converter = new ImageConverter();
			return (byte[])converter.ConvertTo(x, typeof(byte[]));
		}


		/// <summary>
		/// Counts the grid rows after filtering, so the number shown is the number of visible
		/// objects.
		/// </summary>
		private string GetSummary()
		{
			if (dgv.Rows.Count > 0)
			{
				return "Report generated - " + dgv.Rows.Count + " objects listed";
			}
			else
			{
				return "Done - no parsable data found";
			}
		}


		/// <summary>
		/// Several type families share icons, for example the plain, b3 and Infinet script
		/// programs; unknown types get the missing-value image.
		/// </summary>
		private Image GetImage(string type)
		{
			switch (type)
			{
				case "tgml.TGML":
					return imgTgml;
				case "menta.Program":
					return imgMenta;
				case "script.Program":
					return imgScriptProgram;
				case "script.Function":
					return imgScriptFunction;
				case "lon.devicetemplates.EmptyXenta":
					return imgXenta_FunctionBlock;
				case "lon2.devicetemplates.EmptyXenta":
					return imgXenta_FunctionBlock;
				case "bacnet.b3.script.Program":
					return imgScriptProgram;
				case "bacnet.b3.script.Function":
					return imgScriptFunction;
				case "lon.network.DeviceTemplate":
					return imgLon;
				case "lon2.network.DeviceTemplate":
					return imgLon;
				case "iaseries.lon":
					return imgVsd;
				case "iaseries.bacnet":
					return imgVsd;
				case "document.document":
					return imgDoc;
				case "bacnet.mpx.program.script.Program":
					return imgScriptProgramMpx;
				case "bacnet.mpx.program.script.Function":
					return imgScriptFunctionMpx;
				case "bacnet.mpx.program.fb.Program":
					return imgFunctionBlockProgramMpx;
				case "infinity.infinet.script.Program":
					return imgScriptProgram;
				case "infinity.infinet.script.Function":
					return imgScriptFunction;
				default:
					return imgValueMissing;
			}
		}


		/// <summary>
		/// Returns the extension of the first property whose path equals the object's path, without
		/// the dot. It returns "xxx" when none matches, and an empty string when the stored name
		/// has no extension.
		/// </summary>
		private string GetFileExtension(string evbetixPath)
		{
			foreach (var item in docFileNames)
			{
				if (item.Path == evbetixPath )
				{
					return System.IO.Path.GetExtension(item.StringValue).TrimStart(new char[] { '.' });
				}
			}
			return "xxx";
		}


        /// <summary>
        /// Shared by every checkbox and the quick-filter box; ignored while a report or toggle is
        /// running.
        /// </summary>
        private void filterChanged(object sender, EventArgs e)
        {
			if (!working) SetFilter();
		}

        #endregion

        #region input filter

        /// <summary>
        /// Inverts every checkbox and then refilters once; working is held for the whole run so the
        /// fifteen CheckedChanged events do not each rebuild the filter.
        /// </summary>
        private void lblToggle_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
			if (!working)
			{
				working = true;
				chkb3Function.Checked = !chkb3Function.Checked;
				chkb3Script.Checked = !chkb3Script.Checked;
				chkDoc.Checked = !chkDoc.Checked;
				chkFB.Checked = !chkFB.Checked;
				chkFunction.Checked = !chkFunction.Checked;
				chkInfinetFunction.Checked = !chkInfinetFunction.Checked;
				chkInfinetScript.Checked = !chkInfinetScript.Checked;
				chkMpxFb.Checked = !chkMpxFb.Checked;
				chkMpxFunction.Checked = !chkMpxFunction.Checked;
				chkMpxScript.Checked = !chkMpxScript.Checked;
				chkMta.Checked = !chkMta.Checked;
				chkScript.Checked = !chkScript.Checked;
				chkTgml.Checked = !chkTgml.Checked;
				chkWpt.Checked = !chkWpt.Checked;
				chkXif.Checked = !chkXif.Checked;
				working = false;
				SetFilter();
			}
        }
        #endregion

        #region extract

        /// <summary>
        /// Extract is enabled only while at least one row is selected.
        /// </summary>
        private void dgv_SelectionChanged(object sender, EventArgs e)
        {
            if (dgv.SelectedRows.Count > 0)
            {
                btnExtract.Enabled = true;
            }
            else
            {
                btnExtract.Enabled = false;
            }
        }
       

        /// <summary>
        /// Controls stay disabled while the folder dialog is open and then while the worker runs;
        /// they are re-enabled here only if the dialog is not confirmed or an error occurs.
        /// </summary>
        private void btnExtract_Click(object sender, EventArgs e)
        {
            EnblDisabl(false);

            try
            {
                DialogResult result = dlgFolder.ShowDialog();

                if (result == DialogResult.OK) // Test result 
                {
                    bgWorkUdt.RunWorkerAsync();
                }
                else
                {
                    EnblDisabl(true);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show( ex.Message, "Error handling files", MessageBoxButtons.OK, MessageBoxIcon.Error);
                lblStatus.Text = "Error handling files...";
                EnblDisabl(true);
            }             
        }


		/// <summary>
		/// Locks or unlocks the Extract button, the filter group and the grid together so the user
		/// cannot change the selection or filter while work is running.
		/// </summary>
		private void EnblDisabl(bool enbl)
		{
			btnExtract.Enabled = enbl;
			grpFilter.Enabled = enbl;
			dgv.Enabled = enbl;
		}

		#endregion
	}
}
