namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
	using System;
	using System.Collections.ObjectModel;
	using System.Data;
	using System.IO;

	/// <summary>
	/// Classs that is responsible for orchestrating the conversion process of a NETWORK 8000 database.
	/// </summary>
	public class NW8000Process
	{
		/// <summary>
		/// Whole database image; every reader and report below indexes into this one array, so it
		/// must be loaded before any of them run.
		/// </summary>
		private byte[] WorkData;

		private string fileName;

		private string HtmFileName;

		private string CRFileName;

		private string SummaryName;

		private string XMLFileName;

		private string VEOReportFilename;

		private string Flo2ReportFilename;

		private string PrintGroupFilename;

		private string CompressedFileName;

		private Collection<DataTable> ProgramBlocks = new Collection<DataTable>();

		private Collection<DataTable> BlockDefine = new Collection<DataTable>();

		private Collection<DataTable> SystemUnits = new Collection<DataTable>();

		private Collection<NW8000CommunicationPort> Ports = new Collection<NW8000CommunicationPort>();

		private Collection<NW8000PrintGroup> PrintGroups = new Collection<NW8000PrintGroup>();

		private Collection<Collection<NW8000PrintGroup>> PrintDefine = new Collection<Collection<NW8000PrintGroup>>();

		private NW8000CsvDataRead CsvDataInput;

		private NW8000BlockDefine ParseBlocks;

		private NW8000MigrateFileCreate MigrateFile;

		/// <summary>
		/// Report stream is static and shared by all instances; CreateTheReportFile must run before
		/// any WriteLineToReportFile call or that call throws.
		/// </summary>
		private static FileStream reportFile;

		private static StreamWriter reportWriter;

		private static string reportPath;

		/// <summary>
		/// Gets or sets Schedule.
		/// </summary>
		public static NW8000Schedules Schedule { get; set; }

		/// <summary>
		/// Gets or sets Poll.
		/// </summary>
		public static NW8000PollBlocks Poll { get; set; }

		/// <summary>
		/// Gets or sets HeaderInformation.
		/// </summary>
		public static NW8000HeaderInformation HeaderInformation { get; set; }

		/// <summary>
		/// Sets up and opens the report file.
		/// </summary>
		/// <param name="inputFile">The full path of the directory to write the report.</param>
		internal static void CreateTheReportFile(string inputFile)
		{
			// Only the directory of inputFile is used, so report.txt sits beside the database and
			// FileMode.Create overwrites any earlier report.
			reportPath = Path.GetDirectoryName(inputFile);
			reportPath = System.IO.Path.Combine(reportPath, "report.txt");
			reportFile = new FileStream(reportPath, FileMode.Create, FileAccess.Write);
			reportWriter = new StreamWriter(reportFile);
			// AutoFlush keeps each logged line on disk even if the run stops partway through.
			reportWriter.AutoFlush = true;
		}

		/// <summary>
		/// Process the selected NW8000 data file.
		/// </summary>
		/// <param name="infile">The input file path.</param>
		/// <returns>Success or failure.</returns>
		internal bool MigrateTheFile(string infile)
		{
			bool result = false;
			try
			{
				// An empty path is logged rather than thrown; a null path throws and is turned
				// into false by the catch below.
				if (infile.Length > 0)
				{
					result = this.OpenDataFile(infile);
				}
				else
				{
					WriteLineToReportFile("Missing project directory.");
				}
			}
			catch (Exception)
			{
				return false;
			}

			return result;
		}

		/// <summary>
		/// Open the input file and process all the blocks.
		/// </summary>
		/// <param name="filename">The file path and name to open.</param>
		/// <returns>Success or failure.</returns>
		private bool OpenDataFile(string filename)
		{
			bool result = false;

			try
			{
				if (System.IO.File.Exists(filename))
				{
					// Initialize the block and information tables
					// ***********************************************************************

					if (this.BlockDefine.Count < 1)
					{
						this.CsvDataInput = new NW8000CsvDataRead();
						this.BlockDefine = this.CsvDataInput.ReadCsvData("NW8TOTPL.CSV");
						this.CsvDataInput = null;
					}
					else
					{
						this.ProgramBlocks.Clear();
						this.PrintDefine.Clear();
					}

					// Initialize the global variables
					Schedule = new NW8000Schedules();
					// HeaderInformation must be created before TestForValidNW8000File, which fills
					// it from the file header.
					HeaderInformation = new NW8000HeaderInformation();

					this.ParseBlocks = new NW8000BlockDefine(this.BlockDefine);

					this.MigrateFile = new NW8000MigrateFileCreate();

					// Read the database into the workData array
					this.fileName = filename;
					this.WorkData = NW8000ReadData.ReadAllBytes(this.fileName);
					// Validation fills HeaderInformation, and that header data is then used by
					// DefineBlocks and every report.
					if (!this.TestForValidNW8000File(this.WorkData))
					{
						// If not a valid database file, return false
						return result;
					}

					// Read the header, units, parse and build the blocks
					// ***********************************************************************
					string fileBase = Path.GetFileNameWithoutExtension(this.fileName);
					string dirPath = Path.GetDirectoryName(this.fileName);
					// Output names depend on the input base name, so they are set only after the
					// file passed validation.
					this.CreateReportFiles(fileBase, dirPath);

					// Get the units tables
					this.SystemUnits.Clear();
					this.SystemUnits.Add(NW8000ReadData.GetAnalogUnits(this.WorkData));
					this.SystemUnits.Add(NW8000ReadData.GetDigitalUnits(this.WorkData));

					Poll = new NW8000PollBlocks();

					// Ports are not cleared between runs, so calling MigrateTheFile twice on one
					// instance adds the two ports again.
					this.CollectPortDefinesFromDatabase();

					this.CollectPrintGroupsFromDatabase();

					// Parse the blocks and return the migrateable blocks
					this.ProgramBlocks = this.ParseBlocks.DefineBlocks(this.WorkData, HeaderInformation.GetStart, this.SystemUnits, HeaderInformation);
					// ParseBlocks was built from BlockDefine before WorkData was read;
					// DefineBlocks receives the data and the start offset from the header.
					result = this.CheckAndCreateReports(this.ProgramBlocks);
				}
				else
				{
					// If the file is missing, return false
					result = false;
					WriteLineToReportFile("Missing file.");
				}
			}
			catch (Exception ex)
			{
				// If there was an error, report it and return false
				WriteLineToReportFile(ex.Message);
				// Any failure after validation, including report or zip writing, is logged by
				// message only and reported as false.
				return result;
			}

			return result;
		}

		private void CreateReportFiles(string mainFile, string mainPath)
		{
			// Every output goes next to the input file; for input "Site.dat" this gives
			// SiteFull.htm, SiteCR.htm, Site.XML, Site.zip and so on.
			this.HtmFileName = Path.Combine(mainPath, mainFile + "Full.htm");
			this.CRFileName = Path.Combine(mainPath, mainFile + "CR.htm");
			this.SummaryName = Path.Combine(mainPath, mainFile + "Summary.htm");
			this.XMLFileName = Path.Combine(mainPath, mainFile + ".XML");
			this.VEOReportFilename = Path.Combine(mainPath, mainFile + "VEO.htm");
			this.Flo2ReportFilename = Path.Combine(mainPath, mainFile + "Flo2.htm");
			this.PrintGroupFilename = Path.Combine(mainPath, mainFile + "PrintGroup.htm");
			this.CompressedFileName = Path.Combine(mainPath, mainFile + ".zip");
		}

		/// <summary>
		/// Checks for migrateable blocks and initializes the report handling if blocks found.
		/// </summary>
		/// <param name="programBlocks">The full database to use to build reports.</param>
		/// <returns>Success or failure of migrateable blocks.</returns>
		private bool CheckAndCreateReports(Collection<DataTable> programBlocks)
		{
			bool result;
			// With no migratable blocks nothing is written, so no XML, reports or zip appear for
			// that input.
			if (programBlocks.Count > 0)
			{
				// Duplicate address checking runs before the XML and reports are written.
				NW8000TestAsdBusObjects testForDuplicateAddress = new NW8000TestAsdBusObjects();
				testForDuplicateAddress.TestObjectAddresses(programBlocks);

				this.MigrateFile.CreateMigrateFile(programBlocks, this.XMLFileName, HeaderInformation);

				NW8000SummaryMigrationReport reportSummary = new NW8000SummaryMigrationReport();
				reportSummary.CreateReport(programBlocks, HeaderInformation, this.SummaryName);

				NW8000MigrationFullReport reportFullHtm = new NW8000MigrationFullReport();
				reportFullHtm.GenerateReport(programBlocks, HeaderInformation, this.HtmFileName);

				NW8000MigrationCrossReferenceReport reportCrossRef = new NW8000MigrationCrossReferenceReport();
				reportCrossRef.GenerateReport(programBlocks, HeaderInformation, this.CRFileName);

				NW8000VEOReport reportVeo = new NW8000VEOReport(this.WorkData);
				reportVeo.CaptureVEOBlocks();
				reportVeo.CreateReport(programBlocks, HeaderInformation, this.VEOReportFilename);

				NW8000Flo2Report reportFlo = new NW8000Flo2Report();
				reportFlo.CreateReport(programBlocks, HeaderInformation, this.Flo2ReportFilename);

				NW8000PrintGroupReport reportPrintGroup = new NW8000PrintGroupReport(this.PrintDefine);
				reportPrintGroup.CreatePrintGroupReport(HeaderInformation, this.PrintGroupFilename);

				string[] zipFiles = new string[]
				{
					this.SummaryName, this.HtmFileName, this.CRFileName, this.VEOReportFilename,
					this.Flo2ReportFilename, this.PrintGroupFilename, this.XMLFileName,
				};

				// The Summary report is left out of this list, so it stays on disk beside the zip
				// while the other six files are removed once archived.
				string[] removeFiles = new string[]
				{
					this.HtmFileName, this.CRFileName, this.VEOReportFilename,
					this.Flo2ReportFilename, this.PrintGroupFilename, this.XMLFileName,
				};

				NW8000ZipCreate zf = NW8000ZipCreate.Create(this.CompressedFileName, "NETWORK 8000 Migration files");
				foreach (string files in zipFiles)
				{
					zf.AddFile(NW8000ZipCreate.Compression.Deflate, Path.GetFullPath(files), Path.GetFileName(files), string.Empty);
				}

				// The archive is closed before deleting the source files, so every entry has been
				// written by the time they go.
				zf.Close();

				foreach (string fileName in removeFiles)
				{
					if (System.IO.File.Exists(fileName))
					{
						File.Delete(fileName);
					}
				}

				result = true;
			}
			else
			{
				result = false;
				WriteLineToReportFile("No NETWORK 8000 Blocks found.");
			}

			return result;
		}

		/// <summary>
		/// Loads a collection of NW8000PrintGroup collections with the contents of the database print groups.
		/// </summary>
		private void CollectPrintGroupsFromDatabase()
		{
			NW8000PrintGroupDefine PrintGroupDefine = new NW8000PrintGroupDefine(this.WorkData);
			// Five print groups, numbered 0 to 4, are always read; PrintDefine was cleared on
			// repeat runs so it holds exactly these five.
			for (int groupNumber = 0; groupNumber < 5; groupNumber++)
			{
				this.PrintDefine.Add(PrintGroupDefine.DefinePrintGroup(groupNumber));
			}
		}

		/// <summary>
		/// Captures information about the Ports.
		/// </summary>
		private void CollectPortDefinesFromDatabase()
		{
			NW8000PortDefines definePort = new NW8000PortDefines(this.WorkData);
			// Ports are numbered from 1, unlike print groups, which start at 0.
			this.Ports.Add(definePort.CapturePort(1));
			this.Ports.Add(definePort.CapturePort(2));
		}

		/// <summary>
		/// Test for a valid NETWORK 8000 database and return what it finds.
		/// </summary>
		/// <param name="workData">Byte array containing the database.</param>
		/// <returns>TRUE for valid else FALSE.</returns>
		private bool TestForValidNW8000File(byte[] workData)
		{
			bool wasFaulted = false;
			// Byte 80 must hold a value 0 to 9; a byte is never negative, so only values above 9
			// fail. Files shorter than 81 bytes throw instead.
			if (workData[80] < 0 || workData[80] > 9)
			{
				WriteLineToReportFile("Not a valid NETWORK 8000 backup file.");
				return wasFaulted;
			}

			// Header data is stored before the LCM test because that test reads it back from
			// HeaderInformation.
			HeaderInformation.PutData(NW8000ReadData.GetHeaderInformation(workData));
			HeaderInformation.gUserInformation = NW8000ReadData.GetUserInformation(workData);

			// Now some sanity tests
			if (HeaderInformation.GetLCM > 0)
			{
				WriteLineToReportFile("Not a valid NETWORK 8000 backup file, LCM Address present.");
				return wasFaulted;
			}

			// Only this path returns true; both failure paths return wasFaulted, which is still
			// false.
			return !wasFaulted;
		}

		/// <summary>
		/// Write the message to the report file.
		/// </summary>
		/// <param name="reportLine">Message to write.</param>
		internal static void WriteLineToReportFile(string reportLine)
		{
			reportWriter.WriteLine(reportLine);
		}

		/// <summary>
		/// Close the report file and delete the object.
		/// </summary>
		internal static void RemoveResultFile()
		{
			// Same as CloseReportFile; either one ends the report, and writing afterwards throws.
			reportWriter.Close();
			reportFile.Close();
		}

		/// <summary>
		/// Closes the report file.
		/// </summary>
		internal static void CloseReportFile()
		{
			reportWriter.Close();
			reportFile.Close();
		}
	}
}
