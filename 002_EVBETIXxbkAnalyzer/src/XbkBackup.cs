/*
 * Inspects a backup archive, either ZIP or TAR, by reading its entry names and sizes without
 * unpacking it, and can then extract some or all entries into a work folder named after the backup
 * file. ReadContent must run first. It sets the archive type from the file header and passes every
 * entry through CheckContent, which fills the file lists, the database flags and the server facts
 * carried in entry names. ParseVersion then derives UDT paths, the LON version and limits from the
 * server version and type. The extract methods rely on that archive type and record which
 * databases are on disk and their real sizes; Dispose deletes the work folder.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Linq;
using System.Globalization;

using Chilkat;

using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;
using System.Runtime.InteropServices;

namespace EVBETIX_xbk_Analyzer
{
	/// <summary>
	/// Holds one backup's parsed state. The Zip and Tar objects are reused across calls, so options
	/// set on the Tar object by one method stay in effect for the next.
	/// </summary>
	public class XbkBackup : IDisposable
	{
		#region Instance Fields
		
		private Global v = new Global();
		private string tempPath = Path.GetTempPath();
		private bool disposed = false;
		private SafeHandle handle = new SafeFileHandle(IntPtr.Zero, true);
		private string licenseChilkat = "YOUR_CHILKAT_UNLOCK_CODE";
		private Chilkat.Zip zip;
		private Chilkat.Tar tar;
		
		private string xbkFileName;
		private string xbkWorkFolder;
		private string serverType;
		private string serverName;
		private string serverVersion;
		private int serverVersionMajor;
		private int serverVersionMinor;
		private int serverVersionRevision;
		private string serverSerial;
		private DateTime backupTime;
		private string xbkComment;
		private string privatePath;
		private string publicPath;
		private List<string> filesInBackup;
		private List<string> filesInBackupPublic;
		/// <summary>
		/// Holds names under the public UDT prefix that were already listed once, compared
		/// case-insensitively; a name seen three times is added here twice.
		/// </summary>
		private List<string> filesInBackupPublicx2;
		private List<string> filesInBackupPrivate;
		private List<string> filesInBackupSystem;
		private long limitTLog;
		private long limitETLog;
		private long limitLogRecords;
		private int limitObjects;
		/// <summary>
		/// Count and summed uncompressed size of all entries under either the public or the private
		/// UDT prefix.
		/// </summary>
		private long countUdt;
		private long sizeUdt;
		/// <summary>
		/// 1 for the UDT/public layout and 2 for UDT/pu. CheckContent sets it, and ParseVersion
		/// overrides it when the version parses.
		/// </summary>
		private int lonVersion;
		private string lonPath;
		private bool hasLon;
		private bool hasConfiguration;
		private bool isExtractedConfiguration;
		private List<string> pathConfiguration;
		private long sizeConfiguration;
		/// <summary>
		/// Size on disk of the first configuration database after extraction, set by
		/// SetExtractionState; sizeConfiguration is instead the sum of the archive-listed sizes of
		/// all matching entries.
		/// </summary>
		private long sizeConfigurationReal;
		private bool hasEvent;
		private bool isExtractedEvent;
		private List<string> pathEvent;
		private long sizeEvent;
		private long sizeEventReal;
		private bool hasTrend;
		private bool isExtractedTrend;
		private List<string> pathTrend;
		private long sizeTrend;
		private long sizeTrendReal;
		/// <summary>
		/// Holds "zip", "tar", "gzip" or "" as returned by ReadFileHeader, and stays null until
		/// ReadContent runs; for any value other than zip or tar the extract methods skip
		/// unpacking.
		/// </summary>
		private string archiveType;
		/// <summary>
		/// Empty after a clean operation; otherwise a library error text, an exception message or
		/// the list of failed paths.
		/// </summary>
		private string extractResult;
		private bool archiveDamaged;
		private bool isExtracting;
		/// <summary>
		/// Last progress percentage seen by ExtractFileAsync.
		/// </summary>
		private int pctDone;
		
		#endregion
		#region Constructors and Destructors

		/// <summary>
		/// Only prepares the archive objects; the file name, work folder and lists stay null, so
		/// ReadContent and the extract methods need the path constructor.
		/// </summary>
		public XbkBackup()
		{
			Initialize();
		}
		public XbkBackup(string FilePath)
		{
			Initialize();
			
			// file
			xbkFileName = FilePath;
			// For example, "backup1.xbk" becomes "backup1_evbetix_xbk_analyzer" plus a separator,
			// appended to v.tempPath, so each backup name gets its own folder and Dispose can
			// remove it wholesale.
			xbkWorkFolder = v.tempPath + Path.GetFileNameWithoutExtension(FilePath) + "_evbetix_xbk_analyzer" + Path.DirectorySeparatorChar;
			// server
			serverName = null;
			serverType = null;
			serverVersion = null;
			serverVersionMajor = -1;
			serverVersionMinor = -1;
			serverVersionRevision = -1;
			// "NA" remains when no entry name carries a serial number.
			serverSerial = "NA";
			// backup
			backupTime = new DateTime();
			xbkComment = null;
			filesInBackup = new List<string>();
			filesInBackupPublic = new List<string>();
			filesInBackupPublicx2 = new List<string>();
			filesInBackupPrivate = new List<string>();
			filesInBackupSystem = new List<string>();
			// udt
			countUdt = 0;
			sizeUdt = 0;
			// Default LON layout before any entry has been seen.
			lonVersion = 1;
			// configuration
			hasConfiguration = false;
			isExtractedConfiguration = false;
			pathConfiguration = new List<string>();
			sizeConfiguration = 0;
			// event
			hasEvent = false;
			isExtractedEvent = false;
			pathEvent = new List<string>();
			sizeEvent = 0;
			// trend
			hasTrend = false;
			isExtractedTrend = false;
			pathTrend = new List<string>();
			sizeTrend = 0;
			// tar/zip support
			archiveType = null;
			extractResult = "";
			archiveDamaged = false;
		}
		/// <summary>
		/// Creates both archive objects and unlocks them; if an unlock fails, the error text is
		/// printed and construction continues.
		/// </summary>
		private void Initialize()
		{
			// zip/tar support
			zip = new Zip();
			zip.OemCodePage = 65001; // UTF-8
			tar = new Tar();
			if (!zip.UnlockComponent(licenseChilkat))
			{
				Console.WriteLine(zip.LastErrorText);
				return;
			}
			if (!tar.UnlockComponent(licenseChilkat))
			{
				Console.WriteLine(tar.LastErrorText);
				return;
			}
		}
		
		#endregion
		#region IDisposable

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);           
		}
		/// <summary>
		/// On explicit disposal it drops the archive objects and recursively deletes the work
		/// folder with everything extracted into it; any IO error is printed rather than thrown.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if (!disposed)
			{
				if (disposing)
				{ 
					handle.Dispose();
					// Free any other managed objects here.
					try
					{
						zip = null;
						tar = null;
						
						GC.Collect();
						
						if(Directory.Exists(xbkWorkFolder))
							Directory.Delete(xbkWorkFolder, true);
					}
					catch (Exception ex)
					{
						Console.WriteLine(ex.Message);
					}
				}
			}
			// Set on every call, so repeated Dispose calls skip the cleanup.
			disposed = true;         
		}
		#endregion

		#region Properties

		public string XbkFileName		{get{return xbkFileName;}	set{xbkFileName=value;}}
		public string XbkWorkFolder		{get{return xbkWorkFolder;}}
		public string ServerType		{get{return serverType;}}
		public string ServerName		{get{return serverName;}}
		public string ServerVersion		{get{return serverVersion;}}
		public int ServerVersionMajor	{get{return serverVersionMajor;}}
		public int ServerVersionMinor	{get{return serverVersionMinor;}}
		public int ServerVersionRevision{get{return serverVersionRevision;}}
		public string ServerSerial		{get{return serverSerial;}}
		public DateTime BackupTime		{get{return backupTime;}}
		public string XbkComment		{get{return xbkComment;}}
		public string PrivatePath		{get{return privatePath;}}
		public string PublicPath		{get{return publicPath;}}
		public List<string> FilesInBackup		{get{return filesInBackup;}}
		public List<string> FilesInBackupPublic	{get{return filesInBackupPublic;}}
		public List<string> FilesInBackupPublicx2{get{return filesInBackupPublicx2;}}
		public List<string> FilesInBackupPrivate{get{return filesInBackupPrivate;}}
		public List<string> FilesInBackupSystem	{get{return filesInBackupSystem;}}
		public long LimitTLog			{get{return limitTLog;}}
		public long LimitETLog			{get{return limitETLog;}}
		public long LimitLogRecords		{get{return limitLogRecords;}}
		public int LimitObjects			{get{return limitObjects;}}
		public long CountUdt			{get{return countUdt;}}
		public long SizeUdt				{get{return sizeUdt;}}
		public int LonVersion			{get{return lonVersion;}}
		public string LonPath			{get{return lonPath;}}
		public bool HasLon				{get{return hasLon;}}
		public bool HasConfiguration	{get{return hasConfiguration;}}
		public bool IsExtractedConfiguration{get{return isExtractedConfiguration;}	set{isExtractedConfiguration=value;}}
		public List<string> PathConfiguration{get{return pathConfiguration;}}
		public long SizeConfiguration	{get{return sizeConfiguration;}}
		public long SizeConfigurationReal{get{return sizeConfigurationReal;}set{sizeConfigurationReal=value;}}
		public bool HasEvent			{get{return hasEvent;}}
		public bool IsExtractedEvent	{get{return isExtractedEvent;}	set{isExtractedEvent=value;}}
		public List<string> PathEvent	{get{return pathEvent;}}
		public long SizeEvent			{get{return sizeEvent;}}
		public long SizeEventReal		{get{return sizeEventReal;}set{sizeEventReal=value;}}
		public bool HasTrend			{get{return hasTrend;}}
		public bool IsExtractedTrend	{get{return isExtractedTrend;}	set{isExtractedTrend=value;}}
		public List<string> PathTrend	{get{return pathTrend;}}
		public long SizeTrend			{get{return sizeTrend;}}
		public long SizeTrendReal		{get{return sizeTrendReal;}set{sizeTrendReal=value;}}
		public string ArchiveType		{get{return archiveType;}}
		public string ExtractResult		{get{return extractResult;}}
		public bool ArchiveDamaged		{get{return archiveDamaged;}}
		public bool IsExtracting		{get{return isExtracting;}}
		public int PctDone				{get{return pctDone;}}

		#endregion
		#region Public Methods
		
		/// <summary>
		/// Picks the listing routine from the header bytes. "gzip" and unrecognised files fall to
		/// the default branch and are flagged damaged without throwing, while the listing routines
		/// throw on a missing file name or an empty archive.
		/// </summary>
		public void ReadContent()
		{
			// file header
			archiveType = ReadFileHeader();
			
			switch (archiveType)
			{
				case "tar":
					ReadContentTar();
					break;
				case "zip":
					ReadContentZip();
					break;
				default:
					extractResult = "Could not read xbk file";
					archiveDamaged = true;
					break;
			}
		}
		
		/// <summary>
		/// Wraps one name in a list; the archive library treats the name as a match pattern, not
		/// only as a literal path.
		/// </summary>
		public void ExtractFile(string sourceFileName)
		{
			List<string> lst = new List<string>();
			lst.Add(sourceFileName);
			ExtractFiles(lst);
		}
		
		/// <summary>
		/// For zip, each name goes to UnzipMatching, which returns how many entries it wrote; for
		/// tar, MustMatch is set per name and Untar reruns over the whole archive. The counts are
		/// summed and compared with the number of names, so for two names where one matches
		/// nothing, the total of 1 of 2 stores the library's error text.
		/// </summary>
		public void ExtractFiles(List<string> sourceFileNames)
		{
			extractResult = "";
			int numInFiles = 0;
			try{
				if (ArchiveType == "zip")
				{
					// zip
					if (zip.OpenZip(xbkFileName) == false)
					{
						extractResult = zip.LastErrorText;
						Console.WriteLine(zip.LastErrorText);
						archiveDamaged = true;
						return;
					}
					// paths
					foreach(string s in sourceFileNames)
					{
						numInFiles = numInFiles + zip.UnzipMatching(xbkWorkFolder,s,false);
					}
					// qc
					if ( (numInFiles <= 0) || (numInFiles != sourceFileNames.Count) ) 
					{
						extractResult = zip.LastErrorText;
					}
				}
				else if (ArchiveType == "tar")
				{
					// tar
					tar.UntarFromDir = xbkWorkFolder;
					tar.NoAbsolutePaths = true;
					foreach(string s in sourceFileNames)
					{
						tar.MustMatch = s;
						numInFiles = numInFiles + tar.Untar(XbkFileName);
					}
					// qc
					if ( (numInFiles <= 0) || (numInFiles != sourceFileNames.Count) ) 
					{
						extractResult = tar.LastErrorText;
					}
				}
				// set extraction state
				if (numInFiles > 0) 
				{
					foreach(string s in sourceFileNames)
					{
						SetExtractionState(s);
					}
				}
			}
			catch(Exception ex)
			{
				extractResult = ex.Message;
			}
		}
		
		/// <summary>
		/// Unpacks the whole archive, then marks every database found by ReadContent as extracted.
		/// Unlike ExtractFiles, it throws when no file name is set.
		/// </summary>
		public void ExtractAll()
		{
			extractResult = "";
			
			// files
			if (xbkFileName == null)
			{
				extractResult = "No xbk file specified";
				throw new Exception("No xkb file specified");
			}
			
			if (ArchiveType == "zip")
			{
				// zip
				if (zip.OpenZip(xbkFileName) == false)
				{
					extractResult = zip.LastErrorText;
					Console.WriteLine(zip.LastErrorText);
					archiveDamaged = true;
					return;
				}
				
				zip.VerboseLogging = true;
				
				// Failure means a false return, any error element in the library's XML log, or zip
				// format errors. ExtractErrorPaths also fills extractResult with the failed paths,
				// and the method returns before marking anything extracted.
				if ((zip.Extract(xbkWorkFolder) == false) || ExtractErrorPaths(zip.LastErrorXml) || (zip.HasZipFormatErrors) ) 
				{
					ExtractErrorPaths(zip.LastErrorXml);
					Console.WriteLine(zip.LastErrorText);
					return;
				}
				
				// population
				SetExtractionStateAll();
			}
			else if (ArchiveType == "tar")
			{
				tar.UntarFromDir = xbkWorkFolder;
				tar.NoAbsolutePaths = true;
				// Clears a filter left by an earlier ExtractFiles call on the shared Tar object;
				// otherwise this untar would be limited to that one name.
				tar.MustMatch = "";
				tar.UntarMatchPattern = "*.*";
				
				// Verification runs before unpacking, but its result only decides the outcome
				// after Untar has already written files.
				bool tarVerify = tar.VerifyTar(XbkFileName);
				
				if((tar.Untar(XbkFileName) < 0) || ExtractErrorPaths(tar.LastErrorXml) || (!tarVerify) ) 
				{
					ExtractErrorPaths(tar.LastErrorXml);
					Console.WriteLine(tar.LastErrorText);
					return;
				}
				
				// population
				SetExtractionStateAll();
			}
		}
		
		/// <summary>
		/// Prefixes the library's XML log with a declaration and loads it. Any error element marks
		/// the archive damaged and turns extractResult into a message listing every path element,
		/// with the work folder prefix removed so names read as archive-relative. Returns whether
		/// an error was found.
		/// </summary>
		private bool ExtractErrorPaths(string xmlContent)
		{
			XmlDocument xdoc = new XmlDocument();
			// A null resolver stops the parser from fetching external resources referenced by the
			// log.
			xdoc.XmlResolver = null;
			xdoc.LoadXml("<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"no\" ?>" + v.nl + xmlContent);
			
			bool ret = false;
			if (xdoc.SelectNodes("//error").Count > 0) 
			{
				ret = true;
				archiveDamaged = true;
				
				extractResult = "Not all files extracted successfully." + v.nl;
				
				XmlNodeList nodes = xdoc.SelectNodes("//path");
				for (int i = 0; i < nodes.Count; i++) 
				{
					extractResult = extractResult + " - " + nodes[i].InnerText.Replace(xbkWorkFolder,"") + v.nl;
				}
			}
			
			return ret;
		}
		
		/// <summary>
		/// Marks each database flag found by ReadContent as extracted, then runs SetExtractionState
		/// over every entry name so real sizes are read from disk.
		/// </summary>
		private void SetExtractionStateAll()
		{
			Console.WriteLine("Success!");
			
			if (hasConfiguration == true) 
			{
				isExtractedConfiguration = true;
			}
			if (hasEvent == true) 
			{
				isExtractedEvent = true;
			}
			if (hasTrend == true) 
			{
				isExtractedTrend = true;
			}
			
			// populate
			if (filesInBackup.Count > 0) 
			{
				foreach(string f in filesInBackup)
				{
					SetExtractionState(f);
				}
			}
		}
		
		#endregion
		
		#region Private Methods
		
		/// <summary>
		/// Classifies the file by its first 262 bytes: signatures at offset 0 mean zip or gzip, and
		/// bytes 257 to 261 mean tar. A file shorter than 262 bytes, or a read returning fewer
		/// bytes than asked, leaves the tail zero, so such a file cannot pass the tar test.
		/// </summary>
		private string ReadFileHeader()
		{
			// read first 262 bytes (bits 0 - 261) as header
			byte[] fHeader = new byte[262];
			FileStream fs = System.IO.File.Open(xbkFileName,FileMode.Open,FileAccess.Read);
			using (fs) 
			{
				fs.Read(fHeader,0,262);
			}
			// return
			if(fHeader[0] == 0x50 && fHeader[1] == 0x4B && fHeader[2] == 0x03 && fHeader[3] == 0x04)
			{
				return "zip";
			}
			else if (fHeader[257] == 0x75 && fHeader[258] == 0x73 && fHeader[259] == 0x74 && fHeader[260] == 0x61 && fHeader[261] == 0x72)
			{
				return "tar";
			}
			else if(fHeader[0] == 0x50 && fHeader[1] == 0x4B && fHeader[2] == 0x5 && fHeader[3] == 0x6)
			{
				return "zip";
			}
			else if(fHeader[0] == 0x50 && fHeader[1] == 0x4B && fHeader[2] == 0x7 && fHeader[3] == 0x8)
			{
				return "zip";
			}
			else if(fHeader[0] == 0x1f && fHeader[1] == 0x8b)
			{
				return "gzip";
			}
			else 
			{
				return "";
			}
		}
		
		/// <summary>
		/// Opens the archive and walks its entries by index, skipping directory entries and passing
		/// the others to CheckContent with their uncompressed size; an archive with no entries is
		/// flagged damaged and throws. The zip comment read afterwards replaces any comment taken
		/// from a .comment entry during the loop.
		/// </summary>
		private void ReadContentZip()
		{
			// files
			if (xbkFileName == null)
			{
				extractResult = "No xbk file specified";
				throw new Exception("No xkb file specified");
			}
			
			// open
			zip.OpenZip(xbkFileName);
			int nEntries = zip.NumEntries;
			
			// qc
			if (nEntries == 0)
			{
				archiveDamaged = true;
				throw new Exception("Not a valid ZIP archive or damaged");
			}
			
			// content
			Chilkat.ZipEntry entry = null;
			for (int i = 0; i <= nEntries - 1;i++)
			{
				entry = zip.GetEntryByIndex(i);
				if (entry.IsDirectory == false) 
				{
					CheckContent(entry.FileName, entry.UncompressedLength);
				}
			}
			
			// xbk comment
			xbkComment = zip.Comment;
			
			// parse server version
			ParseVersion();
		}
		
		/// <summary>
		/// Gets the entry list as XML from the Tar object and reads the filename and size child
		/// elements of each entry; fewer than two entries counts as damaged. A size that is not a
		/// plain integer makes Int64.Parse throw out of ReadContent.
		/// </summary>
		private void ReadContentTar()
		{
			// files
			if (xbkFileName == null)
			{
				extractResult = "No xbk file specified";
				throw new Exception("No xkb file specified");
			}
			
			// entries
			string entries = tar.ListXml(xbkFileName);
			
			// qc
			if (entries == null)
			{
				archiveDamaged = true;
				throw new Exception("Not a valid TAR archive or damaged");
			}
			
			// parse
			XmlDocument xdoc = new XmlDocument();
			xdoc.XmlResolver = null;
			xdoc.LoadXml(entries);
			
			// content
			XmlNodeList xnList = xdoc.SelectNodes("//entry");
			
			// qc
			if (xnList.Count <= 1)
			{
				archiveDamaged = true;
				throw new Exception("Not a valid TAR archive or damaged");
			}
			
			#region content
			
			string fileName;
			string expandedSize;

			foreach (XmlNode xn in xnList)
			{
				fileName = xn["filename"].InnerText;
				expandedSize = xn["size"].InnerText;
				
				CheckContent(fileName, Int64.Parse(expandedSize) );
			}
			
			#endregion
			
			// parse server version
			ParseVersion();
		}
		
		/// <summary>
		/// Classifies one entry name by substring tests, so a match can occur anywhere in the path.
		/// The public UDT, private UDT and System branches are exclusive of each other, but server
		/// facts, databases, LON and server type are tested independently, so one name can set
		/// several. Sizes, counts and lists only grow, so calling ReadContent twice doubles them.
		/// </summary>
		private void CheckContent(string fName, long fSize)
		{
			// packages
			filesInBackup.Add(fName);
			
			// udt
			if (fName.Contains("UDT/pu"))
			{
				// This branch takes both the "UDT/pu/" and "UDT/public/" layouts; the inner tests
				// below set the path and LON version from whichever one appeared.
				if (filesInBackupPublic.Contains(fName,StringComparer.OrdinalIgnoreCase))
				{
					filesInBackupPublicx2.Add(fName);
				}
				
				filesInBackupPublic.Add(fName);
				
				if (fName.Contains("UDT/public/"))
				{
					// custom version!!!
					publicPath = "UDT/public/";
					lonVersion = 1;
					// Yields "UDT/public/public/lon" from the prefix set just above.
					lonPath = publicPath + "public/lon"; 
				}
				else if (fName.Contains("UDT/pu/"))
				// default!!!
				{
					publicPath = "UDT/pu/";
					lonVersion = 2;
					lonPath = publicPath + "public/lon2"; 
				}
				
				// count
				sizeUdt = sizeUdt + fSize;
				countUdt = countUdt + 1;
			}
			else if (fName.Contains("UDT/pr"))
			{
				filesInBackupPrivate.Add(fName);
				
				if (fName.Contains("UDT/private/"))
				{
					// custom version!!!
					privatePath = "UDT/private/";
				}
				else if (fName.Contains("UDT/pr/"))
				{
					privatePath = "UDT/pr/";
				}
				
				// count
				sizeUdt = sizeUdt + fSize;
				countUdt = countUdt + 1;
			}
			else if (fName.Contains("System/"))
			{
				filesInBackupSystem.Add(fName);
			}
			
			// server info
			if (fName.Contains(".serverserialnr"))
			{
				// The value is the text before the last dot, e.g. "123.serverserialnr" gives
				// serial "123".
				serverSerial = StringToProperty(fName);
			}
			if (fName.Contains(".backuptime"))
			{
				// The text before the suffix follows the pattern yyyyMMdd-HHmmss.
				backupTime = StringToDateTime(StringToProperty(fName));
			}
			if (fName.Contains(".serverrevision"))
			{
				serverVersion = StringToProperty(fName);
			}
			if (fName.Contains(".servername"))
			{
				serverName = StringToProperty(fName);
			}
			if (fName.Contains(".comment"))
			{
				// For a .comment entry, the file is extracted immediately and read; ArchiveType is
				// already set by ReadContent, so ExtractFile can run here.
				xbkComment = CommentFromTar(fName);
			}
			
			// configuration
			if ( (fName.Contains("configuration.db")) && (!fName.Contains("configuration.db-shm")) && (!fName.Contains("configuration.db-wal")) )
			{
				// The -shm and -wal side files are excluded, so only the main database file
				// counts; several matching entries add their sizes together.
				hasConfiguration = true;
				pathConfiguration.Add(fName);
				sizeConfiguration = sizeConfiguration + fSize;
			}
			
			// event
			if ( (fName.Contains("event.db")) && (!fName.Contains("event.db-shm")) && (!fName.Contains("event.db-wal")) )
			{
				hasEvent = true;
				pathEvent.Add(fName);
				sizeEvent = sizeEvent + fSize;
			}
			
			// trend
			if ( (fName.Contains("trend.db")) && (!fName.Contains("trend.db-shm")) && (!fName.Contains("trend.db-wal")) )
			{
				hasTrend = true;
				pathTrend.Add(fName);
				sizeTrend = sizeTrend + fSize;
			}
			
			// lon
			if ( (fName.Contains("/lon/devicetemplates/")) || (fName.Contains("/lon/types/")) 
			    || (fName.Contains("/lon2/devicetemplates/")) || (fName.Contains("/lon2/types/")) )
			{
				// LON content counts as present when any device template or type folder of either
				// layout appears.
				hasLon = true;
			}
			
			// server type
			if ( (fName.EndsWith(".servertype")) ) 
			{
				// The tests are literal: "server.AS-B-24L." does not contain "server.AS-B-24."
				// because an L follows the digits, so each variant reaches its own branch.
				// Unlisted names give "NA".
				if ( (fName.Contains("server.AS.")) || (fName.Contains("Automation Server.")) || (fName.Contains("Automation Server ")) )
				{
					serverType = "AS";
				}
				else if (fName.Contains("server.AS-P."))
				{
					serverType = "AS-P";
				}
				else if (fName.Contains("server.AS-B."))
				{
					serverType = "AS-B";
				}
				else if (fName.Contains("server.AS-B-24."))
				{
					serverType = "AS-B-24";
				}
				else if (fName.Contains("server.AS-B-36."))
				{
					serverType = "AS-B-36";
				}
				else if (fName.Contains("server.AS-B-24L."))
				{
					serverType = "AS-B-24L";
				}
				else if (fName.Contains("server.AS-B-36L."))
				{
					serverType = "AS-B-36L";
				}
				else if ( (fName.Contains("server.EC.")) || (fName.Contains("Enterprise Central.")) )
				{
					serverType = "EC";
				}
				else if ( (fName.Contains("server.ES.")) || (fName.Contains("Enterprise Server.")) )
				{
					serverType = "ES";
				}
				else if ( (fName.Contains("server.PCS.")) || (fName.Contains("Project Configuration Server.")) )
				{
					serverType = "PCS";
				}
				else
				{
					serverType = "NA";
				}
			}
		}
		
		/// <summary>
		/// Splits serverVersion into three numbers, e.g. "1.7.2" gives 1, 7 and 2. Versions from
		/// 1.8 on select UDT/pr, UDT/pu and LON 2; earlier ones select UDT/private, UDT/public and
		/// LON 1, overriding CheckContent. Any failure lands in the catch: a null version when no
		/// .serverrevision entry exists, fewer than three parts, or a part beyond Int16.
		/// </summary>
		private void ParseVersion()
		{
			try
			{
				// version
				serverVersionMajor = Convert.ToInt16( serverVersion.Split('.')[0] );
				serverVersionMinor = Convert.ToInt16( serverVersion.Split('.')[1] );
				serverVersionRevision = Convert.ToInt16( serverVersion.Split('.')[2] );
				// udt paths & lon version
				if ( (serverVersionMajor == 1 && serverVersionMinor >= 8) || (serverVersionMajor >= 2) )
				// default!!!
				{
					privatePath = "UDT/pr/";
					publicPath = "UDT/pu/";
					lonVersion = 2;
					lonPath = publicPath + "public/lon2";
				}
				else
				{
					// custom version!!!
					privatePath = "UDT/private/";
					publicPath = "UDT/public/";
					lonVersion = 1;
					lonPath = publicPath + "public/lon";
				}
				// limits log
				if ( (serverType == "EC") || (serverType == "ES") || (serverType == "PCS") || (serverType == "NA") )
				{
					// limitTLog is fixed for these types, while limitETLog depends on the version:
					// 1.3.x gives 5000 and 1.4.x gives 25000, and major version 2 or higher always
					// takes the else branch.
					limitTLog = 2000;
					if ( (serverVersionMajor == 1 && serverVersionMinor <= 3) )
					{
						limitETLog = 5000;
					}
					else
					{
						limitETLog = 25000;
					}
					limitLogRecords = 2500000000; // A LOT!!!
				}
				else if ( (serverType == "AS-P") )
				{
					// For example, AS-P at 1.7 gets 1000, 1500 and 3800000, and at 1.8 or later
					// gets 3000, 1500 and 10000000.
					if ( (serverVersionMajor == 1 && serverVersionMinor <= 7) )
					{
						limitTLog = 1000;
					}
					else
					{
						limitTLog = 3000;
					}
					
					limitETLog = 1500;
					if ( (serverVersionMajor == 1 && serverVersionMinor <= 7) )
					{
						limitLogRecords = 3800000;
					}
					else
					{
						limitLogRecords = 10000000;
					}
				}
				else
				{
					// All remaining types, including plain AS and the AS-B variants, take these
					// values.
					limitTLog = 1000;
					limitETLog = 1500;
					if ( (serverVersionMajor == 1 && serverVersionMinor <= 7) )
					{
						limitLogRecords = 3800000;
					}
					else
					{
						limitLogRecords = 10000000;
					}
				}
				// udt limit objects
				if ( serverType.StartsWith("AS") )
				{
					// Only types starting with AS get an object limit, e.g. AS-B-24 at 2.0 gets
					// 238312; other types keep limitObjects at its default of zero.
					if ( (serverVersionMajor == 1 && serverVersionMinor >= 9) || (serverVersionMajor > 1) )
					{
						if (serverType == "AS")
						{
							limitObjects = 119156;
						}
						else if (serverType == "AS-P")
						{
							limitObjects = 476624;
						}
						else 
						{
							limitObjects = 238312;
						}
					}
					else 
					{
						limitObjects = 104857; // 1048575 / 10;	 
					} 
				}
			}
			catch (Exception)
			{
				// handle file with only comment
				xbkComment = "Zipped database!";
				// This fallback overwrites any comment read earlier and resets the type and
				// version to "NA". Limits and paths set before the failing statement keep their
				// values, and the revision is not reset.
				serverVersionMajor = -1;
				serverVersionMinor = -1;
				serverVersion = "NA";
				serverType = "NA";
				return ;
			}
		}
		
		/// <summary>
		/// Strips the suffix after the last dot. For a .servername name starting with "_", the
		/// underscore becomes a leading slash and "_Servers_" becomes "/Servers/", so
		/// "_Site_Servers_AS1.servername" gives "/Site/Servers/AS1". A name with no dot makes
		/// LastIndexOf return -1, and Substring then throws.
		/// </summary>
		private static string StringToProperty(string tmpName)
		{
			if ( (tmpName.Contains(".servername")) && (tmpName.Substring(0,1) == "_") )
			{
				tmpName = "/" + tmpName.Substring(1).Replace("_Servers_","/Servers/");
			}
			
			return tmpName.Substring(0,tmpName.LastIndexOf('.'));
		}
		
		/// <summary>
		/// Extracts the named entry into the work folder and reads it as text; any failure yields
		/// an empty comment.
		/// </summary>
		private string CommentFromTar(string tmpName)
		{
			try
			{
				ExtractFile(tmpName);
				return File.ReadAllText(xbkWorkFolder + tmpName);
			}
			catch (Exception)
			{
				return "";
			}
		}
		
		/// <summary>
		/// Parses in the invariant culture and treats the value as UTC; without AdjustToUniversal,
		/// .NET returns it converted to local time. A string that does not match throws
		/// FormatException out of ReadContent.
		/// </summary>
		private static DateTime StringToDateTime(string time)
		{
			return DateTime.ParseExact(time,"yyyyMMdd-HHmmss",CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal);
		}
		
		/// <summary>
		/// Matches case-insensitively, and the pattern "*.db" counts for every database type
		/// already found. Only the size of the first path in each list is recorded, read from the
		/// work folder, so that file must already be there.
		/// </summary>
		private void SetExtractionState(string name)
		{
			// configuration
			if ( (name.ToLower().Contains("configuration.db")) || (name.ToLower() == "*.db" && hasConfiguration == true) )
			{
				isExtractedConfiguration = true;
				sizeConfigurationReal = (new FileInfo(xbkWorkFolder + pathConfiguration[0])).Length;
			}
			// event
			if ( (name.ToLower().Contains("event.db")) || (name.ToLower() == "*.db" && hasEvent == true) )
			{
				isExtractedEvent = true;
				sizeEventReal = (new FileInfo(xbkWorkFolder + pathEvent[0])).Length;
			}
			// trend
			if ( (name.ToLower().Contains("trend.db")) || (name.ToLower() == "*.db" && hasTrend == true) )
			{
				isExtractedTrend = true;
				sizeTrendReal = (new FileInfo(xbkWorkFolder + pathTrend[0])).Length;
			}
		}
		
		#endregion
		
		#region Extract Async - Not for multiple files
		
		/// <summary>
		/// Extracts a single name. For zip it runs the library's background task and polls it every
		/// 100 ms, exposing progress through PctDone and IsExtracting; tar takes the synchronous
		/// path with the same filter used by ExtractFiles.
		/// </summary>
		public void ExtractFileAsync(string sourceFileName)
		{
			extractResult = "";
			
			try{
				if (ArchiveType == "zip")
				{
					// async
					isExtracting = true;
					zip.OpenZip(xbkFileName);
					Task t = zip.UnzipMatchingAsync(xbkWorkFolder,sourceFileName,false);
					if (t == null)
					{
						Console.WriteLine(zip.LastErrorText);
						return;
					}
					if (!t.Run())
					{
						Console.WriteLine(zip.LastErrorText);
						return;
					}
					// wait
					while (t.Finished == false)
					{
						// check percentage
						if (t.PercentDone != pctDone) 
						{
							pctDone = t.PercentDone;
							Console.WriteLine(Convert.ToString(pctDone) + " %");
						}
						
						// cooldown
						t.SleepMs(100);
					}
					isExtracting = false;
					// Any status other than 7 ends the method before extraction state is set.
					if (t.StatusInt != 7)
					{
						Console.WriteLine("Task did not complete.");
						Console.WriteLine("task status: " + t.Status);
						return ;
					}
					bool ret = t.GetResultBool();
				}
				else if (ArchiveType == "tar")
				{
					// tar
					tar.UntarFromDir = xbkWorkFolder;
					tar.NoAbsolutePaths = true;
					tar.MustMatch = sourceFileName;
					if (tar.Untar(XbkFileName) < 0)
					{
						extractResult = tar.LastErrorText;
					}
				}
				// set extraction state
				SetExtractionState(sourceFileName);
			}
			catch(Exception ex)
			{
				extractResult = ex.Message;
			}
		}
		#endregion

	}
}
