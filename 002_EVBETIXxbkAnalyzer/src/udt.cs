/*
 * Record classes made only of fields hold object and property values, with nullable or -1 defaults
 * marking values that are absent, plus per-kind counters and upgrade history entries. UdtFile
 * takes one file from the xbk work folder and reads its first bytes to tell zip, gzip or tar
 * apart. It unpacks zip or gzip into a "#udttemp#" subfolder, converts the payload according to
 * EvbetixType, and copies it to a destination under a name built from EvbetixPath. Call order is
 * construction, which unlocks the Chilkat objects and derives the work folders, then WriteFile,
 * then Dispose, which deletes the temporary subfolder.
 */
using Microsoft.Win32.SafeHandles;
using System;
using System.Data;
using System.IO;
using System.Xml;
using System.Runtime.InteropServices;
using System.Globalization;
using Chilkat;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>
    /// Nullable Id and value fields let a missing database value be told apart from zero or an
    /// empty string.
    /// </summary>
    public class EvbetixPropertyDb
	{
		//ObjectInstance
		public long? Id;
		public long? ObjectInstanceId;
		public string GUID;
		public string Name;
		public string Path;
		//PropertyInstance
		public string TypeName;
		public string Base;
		public long? IntValue;
		public double? RealValue;
		public string StringValue;
		public string Value;
	}

	/// <summary>
	/// Each field name carries the prefix of the group it belongs to, so values from several groups
	/// can sit in one flat record.
	/// </summary>
	internal class EvbetixPropertyExtendedDb
	{
		//ObjectType
		public string ObjectType_Base;
		//ObjectInstance
		public long? ObjectInstance_Id;
		public string ObjectInstance_GUID;
		public string ObjectInstance_TypeName;
		public string ObjectInstance_Path;
		public string ObjectInstance_Name;
		public string ObjectInstance_DESCR;
		//PropertyInstance
		public long? PropertyInstance_Id;
		public string PropertyInstance_TypeName;
		public string PropertyInstance_Name;
		public long? PropertyInstance_IntValue;
		public double? PropertyInstance_RealValue;
		public string PropertyInstance_StringValue;
		public string PropertyInstance_Value;
	}

	/// <summary>
	/// Port and Protocol start as the strings "4444" and "2", so a record whose fields are never
	/// assigned still carries these values.
	/// </summary>
	internal class EvbetixServerDb
    {
		//ObjectInstance
		public long? Id;
		public long? ObjectInstanceId;
		public string GUID;
		public string ServerName;
		public string FullPath;
		public string Type;
		public string LiveIdentifier;
		// OPCClient Properties
		public string Address;
		public string Port = "4444";
		public string Protocol = "2";
	}

	/// <summary>
	/// Uses -1 instead of null to mark an Id or IntValue that was not assigned.
	/// </summary>
	internal class EvbetixPortDb
	{
		//ObjectInstance
		public long Id = -1;
		public string Name;
		public string TypeName;
		//PropertyInstance
		public long IntValue = -1;
	}

	/// <summary>
	/// The integer and double flags start at -1 to mean "not read", while TransferRate uses null
	/// for the same purpose.
	/// </summary>
	internal class EvbetixBindDb
    {
		//ObjectInstance
		public long? Id;
		//PropertyInstance
		public string Subject;
		public string SubjectProperty;
		public string Target;
		public string TargetProperty;
		public int Locked = -1;
		public int Disabled = -1;
		public int ValidState = -1;
		public int InvalidCode = -1;
		public int TransferState = -1;
		public long? TransferRate = null;
		public double DeltaFilter = -1;
		public int Retransmit = -1;
		public string ForeignReference;
	}

	internal class EvbetixWorkspaceDb
	{
		//ObjectInstance
		public long Id = -1;
		public string TypeName;
		public string NAME;
		public string Path;
	}

	/// <summary>
	/// All counters start at zero and are only ever meant to be added to.
	/// </summary>
	public class EvbetixTrendCountDb
	{
		//TLog
		public long TLog = 0;
		public long TLogSignalTriggered = 0;
		public long TLogChangeOfValue = 0;
		public long TLogMeter = 0;
		public long ManualTLog = 0;
		//EmbeddedTLog
		public long ETLog = 0;
		//BACnetTrend
		public long BACnet = 0;
		public long BACnetInterval = 0;
		public long BACnetCOV = 0;
	}

	/// <summary>
	/// PropertyString starts as "" rather than null, so string operations on an unassigned record
	/// do not throw.
	/// </summary>
	public class EvbetixPropertyCountDb
	{
		//ObjectInstance
		public string PropertyString = "";
		public double PropertyReal = 0;
		public long PropertyInt = 0;
		public long Count;
	}

	internal class EvbetixModbusCountDb
	{
		// OPCServerComm
		// ModbusSerialServer
		public long ModbusPoint = 0;
		public long ModbusValue = 0;
		public long ModbusRTUNetwork = 0;
		public long ModbusRTUSlave = 0;

		// ModbusTCPServer
		public long ModbusTCPNetwork = 0;
		public long ModbusTCPDevice = 0;
		public long ModbusTCPGateway = 0;
		public long ModbusSlaveDevice = 0;
		public long ModbusRTUInterface = 0;
		public long ModbusTCPInterface = 0;
	}

	/// <summary>
	/// Subnet and Node are nullable, while LonVersion defaults to 0.
	/// </summary>
	internal class LonWorksDeviceDb
    {
		//ObjectInstance
		public long? Id;
		public long? ObjectInstanceId;
		public string Path;
		//PropertyInstance
		public int LonVersion = 0;
		public string Neuron;
		public long? Subnet;
		public long? Node;
	}

	public class UpgradeHistory
	{
		public string FromVersion;
		public string ToVersion;
		public DateTime? TimeOfUpgrade;
	}

	public class UdtFile:IDisposable
	{
		private bool disposed = false;
		private readonly Global v = new Global();
		private Chilkat.Zip zip;
		private Chilkat.Gzip gzip;
		// Used public to access to xbk from outside
		private string archiveType;

		// Folder where the uxf/uxd are located
		private string xbkWorkFolder;

		// Private and Public paths
		private string privatePath;
		private string publicPath;

		private string udtWorkFolder;
		// File name obtained from dto
		private string udtFileName;
		// File name in zip
		private string tempFileName;
		private string evbetixPath;
		private string evbetixType;
		private string dbType;

		/// <summary>
		/// Target code page for the menta.Program conversion in WriteFile. The single-argument
		/// constructor leaves it at 0 unless the property is set.
		/// </summary>
		private int ansiCodePage;

		// For Test Xml
		private string lastError;
		private readonly SafeHandle handle = new SafeFileHandle(IntPtr.Zero, true);
		private string licenseChilkat = "CHILKAT_UNLOCK_CODE";

		// Dispose
		public void Dispose()
		{
			Dispose(true);
			System.GC.SuppressFinalize(this);
		}

		/// <summary>
		/// A second call returns at once because of the disposed flag. Deleting udtWorkFolder
		/// recursively removes every extracted and converted file, and a failure is printed rather
		/// than thrown.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if (disposed)
				return;

			if (disposing)
			{
				handle.Dispose();
				// Free any other managed objects here.
				try
				{
					if (Directory.Exists(udtWorkFolder))
					{
						Directory.Delete(udtWorkFolder, true);
					}
				}
				catch (Exception ex)
				{
					Console.WriteLine(ex.Message);
				}
			}
			disposed = true;
		}

		public string ArchiveType
		{
			get { return archiveType; }
		}

		// Folder where the xbk/uxd are located
		public string XbkWorkFolder
		{
			get { return xbkWorkFolder; }
			set { xbkWorkFolder = value; }
		}
		//Private and Public paths to take the evbetix files from the filename
		public string PrivatePath
		{
			get { return privatePath; }
		}
		public string PublicPath
		{
			get { return publicPath; }
		}
		public string UdtWorkFolder
		{
			get { return udtWorkFolder; }
			set { udtWorkFolder = value; }
		}
		// File name obtained from dto
		public string UdtFileName
		{
			get { return udtFileName; }
			set { udtFileName = value; }
		}
		// File name in zip
		public string TempFileName
		{
			get { return tempFileName; }
			set { tempFileName = value; }
		}

		public string EvbetixPath
		{
			get { return evbetixPath; }
			set { evbetixPath = value; }
		}

		public string EvbetixType
		{
			get { return evbetixType; }
			set { evbetixType = value; }
		}

		public string DbType
		{
			get { return dbType; }
			set { dbType = value; }
		}

		public int AnsiCodePage
		{
			get { return ansiCodePage; }
			set { ansiCodePage = value; }
		}

		// For Test Xml
		public string LastError
		{
			get { return lastError; }
			set { lastError = value; }
		}

		/// <summary>
		/// Every constructor calls this first. If unlocking fails, the error text is printed and
		/// the method returns, with the zip and gzip objects created but not unlocked.
		/// </summary>
		private void Initialize()
		{
			zip = new Chilkat.Zip();
			gzip = new Chilkat.Gzip();
			// Any string unlocks the component for the 1st 30-days.
			bool success = zip.UnlockComponent(licenseChilkat);
			if (success != true)
			{
				Console.WriteLine(zip.LastErrorText);
				return;
			}
			success = gzip.UnlockComponent(licenseChilkat);
			if (success != true)
			{
				Console.WriteLine(gzip.LastErrorText);
				return;
			}
			// Chilkat Component Ok
		}

		public UdtFile(string xbkWorkFolder)
		{
			Initialize();
			this.xbkWorkFolder = xbkWorkFolder;
			// Plain concatenation, so xbkWorkFolder needs a trailing separator; for example
			// "C:\w\" gives "C:\w\#udttemp#\".
			udtWorkFolder = xbkWorkFolder + "#udttemp#" + Path.DirectorySeparatorChar;
		}

		public UdtFile(string xbkWorkFolder, string udtFileName)
		{
			Initialize();
			this.xbkWorkFolder = xbkWorkFolder;
			udtWorkFolder = xbkWorkFolder + "#udttemp#" + Path.DirectorySeparatorChar;
			this.udtFileName = udtFileName;
			// Captures the current culture's ANSI code page at construction time, not at write
			// time.
			ansiCodePage = CultureInfo.CurrentCulture.TextInfo.ANSICodePage;
		}

		public UdtFile(string privatePath, string publicPath, string xbkWorkFolder, string evbetixPath, string evbetixType, string dbType)
		{
			Initialize();
			this.privatePath = privatePath;
			this.publicPath = publicPath;
			this.xbkWorkFolder = xbkWorkFolder;
			udtWorkFolder = xbkWorkFolder + "#udttemp#" + Path.DirectorySeparatorChar;
			this.evbetixPath = evbetixPath;
			this.evbetixType = evbetixType;
			this.dbType = dbType;
			// fileNameFromBaseType reads DbType, EvbetixType and both path fields, so those must
			// be assigned before this line.
			this.udtFileName = fileNameFromBaseType();
			ansiCodePage = CultureInfo.CurrentCulture.TextInfo.ANSICodePage;
		}

		// UDT methods

		private string ReadFileHeader()
		{
			// Reads from xbkWorkFolder + udtFileName; 262 bytes is just enough to reach the tar
			// check at indexes 257 to 261.
			FileStream file = File.Open(xbkWorkFolder + udtFileName, FileMode.Open);
			byte[] buffer = new byte[262];
			try
			{
				// A file shorter than 262 bytes leaves the remaining buffer bytes at zero, so the
				// checks that need those bytes do not match.
				file.Read(buffer, 0, 262);
				file.Close();
				file.Dispose();
			}
			finally
			{
				if (file != null)
				{
					file.Close();
					file.Dispose();
				}
			}

			//zip has 3 possible signatures
			if ((buffer[0] == 0x50) && (buffer[1] == 0x4B) && (buffer[2] == 0x03) && (buffer[3] == 0x04))
			{
				return "zip";
			}
			if ((buffer[0] == 0x1F) && (buffer[1] == 0x8B))
			{
				return "gzip";
			}
			if ((buffer[0] == 0x50) && (buffer[1] == 0x4B) && (buffer[2] == 0x05) && (buffer[3] == 0x06))
			{
				return "zip";
			}
			if ((buffer[0] == 0x50) && (buffer[1] == 0x4B) && (buffer[2] == 0x07) && (buffer[3] == 0x08))
			{
				return "zip";
			}
			if ((buffer[257] == 0x75) && (buffer[258] == 0x73) && (buffer[259] == 0x74) && (buffer[260] == 0x61) && (buffer[261] == 0x72))
			{
				return "tar";
			}
			return "";
		}

		/// <summary>
		/// Must run after OpenZip and before Unzip, because it checks every entry name before
		/// anything is written. One escaping entry throws and aborts the whole extraction.
		/// tempFileName ends up as the name of the last entry that is not a directory.
		/// </summary>
		private void ReadContentZip()
		{
			int numEntries = zip.NumEntries;
			if (numEntries == 0)
			{
				throw new Exception("Not a valid ZIP archive or damaged");
			}
			ZipEntry entry = null;
			for (int i = 0; i <= numEntries - 1; i++)
			{
				entry = zip.GetEntryByIndex(i);
				if (!IsInsideFolder(udtWorkFolder, entry.FileName))
				{
					throw new Exception("ZIP entry outside of extraction folder: " + entry.FileName);
				}
				if (!entry.IsDirectory)
				{
					tempFileName = entry.FileName;
				}
			}
		}

		/// <summary>
		/// Both paths are resolved to full form before comparing. The added trailing separator
		/// stops "C:\w\#udttemp#" from prefix-matching a sibling such as "C:\w\#udttemp#x\". An
		/// entry "..\a.txt" resolves outside the base and gives false. The comparison ignores case.
		/// </summary>
		private static bool IsInsideFolder(string folder, string relativeName)
		{
			string basePath = Path.GetFullPath(folder);
			if (!basePath.EndsWith(Path.DirectorySeparatorChar.ToString()))
			{
				basePath += Path.DirectorySeparatorChar;
			}
			string fullPath = Path.GetFullPath(Path.Combine(basePath, relativeName));
			return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase);
		}

		public void ExtractFile()
		{
			// Reading header could be done after having unziped
			archiveType = ReadFileHeader();
			try
			{
				// Exceptions from opening, validating or unpacking are caught below; the message
				// is dropped and tempFileName is cleared. Callers detect failure through
				// tempFileName, or through files that were never written.
				if (archiveType == "zip")
				{
					// OpenZip reads the archive from xbkWorkFolder + udtFileName, while Unzip
					// writes into udtWorkFolder, the folder that ReadContentZip validated against.
					zip.OpenZip(xbkWorkFolder + udtFileName);
					ReadContentZip();
					zip.Unzip(udtWorkFolder);
					zip.CloseZip();
				}
				else if (archiveType == "gzip")
				{
					// The folder is created first because the gzip call writes its output file
					// inside it. For "tar" or "" neither branch runs and tempFileName keeps its
					// earlier value.
					if (!Directory.Exists(udtWorkFolder))
					{
						Directory.CreateDirectory(udtWorkFolder);
					}
					// The unpacked gzip output takes the source's bare file name, for example
					// "a/b/x.cdata" gives "x.cdata".
					tempFileName = Path.GetFileName(udtFileName);
					gzip.UncompressFile(xbkWorkFolder + udtFileName, udtWorkFolder + Path.GetFileName(udtFileName));
				}
			}
			catch (Exception ex)
			{
				string extraMessage = ex.Message;
				tempFileName = "";
			}
		}

		/// <summary>
		/// type 0 extracts the file and converts it in place, type 1 reads the XML file directly,
		/// and any other value writes nothing. The output name is the flattened path plus "." plus
		/// extension, so the default "" leaves a trailing dot.
		/// </summary>
		public void WriteFile(string dest, int type, string extension = "")
		{
			switch (type)
			{
				case 0:
					// Write Zip
					ExtractFile();
					// This runs only if an entry was found. A fresh instance has tempFileName
					// null, not "", so both cases are skipped.
					if (!string.IsNullOrEmpty(tempFileName))
					{
						// The extracted file holds base64 text; its decoded bytes overwrite the
						// same file before the copy below.
						if (evbetixType == "lon.devicetemplates.EmptyXenta" || evbetixType == "lon2.devicetemplates.EmptyXenta")
						{
							var base64ToMta = File.ReadAllText((UdtWorkFolder + tempFileName));
							File.WriteAllBytes((UdtWorkFolder + tempFileName), System.Convert.FromBase64String(base64ToMta));
						}
						else if (evbetixType == "menta.Program")
						{
							// Reads the file as UTF-8 and rewrites the same text encoded in
							// ansiCodePage, in place.
							var base64ToAut = File.ReadAllText(UdtWorkFolder + tempFileName, System.Text.Encoding.UTF8);
							File.WriteAllBytes((UdtWorkFolder + tempFileName), System.Text.Encoding.Convert(System.Text.Encoding.UTF8, System.Text.Encoding.GetEncoding(ansiCodePage), System.Text.Encoding.UTF8.GetBytes(base64ToAut)));
						}
						else if (evbetixType == "bacnet.mpx.program.script.Program" || evbetixType == "bacnet.mpx.program.script.Function")
						{
							XmlDocument FileFromBACnetMPX = new XmlDocument();
							FileFromBACnetMPX.XmlResolver = null;
							FileFromBACnetMPX.Load(UdtWorkFolder + tempFileName);
							// Reads the Version attribute of the first PEObject, then selects the
							// Code element whose Version matches it. A missing node throws here,
							// outside ExtractFile's catch, so the exception reaches the caller.
							String ExtractVersion = FileFromBACnetMPX.SelectSingleNode("//PEObject").Attributes["Version"].Value;
							String ExtractCode = FileFromBACnetMPX.SelectSingleNode("//PEObject//Code[@Version='" + ExtractVersion + "']").InnerText;
							if (evbetixType == "bacnet.b3.script.Program" || evbetixType == "bacnet.b3.script.Function" || evbetixType == "script.Program" || evbetixType == "script.Function" || evbetixType == "bacnet.mpx.program.script.Program" || evbetixType == "bacnet.mpx.program.script.Function")
							{
								// The base64 test runs on the code with CRLF removed; text that
								// matches the whole pattern is decoded as UTF-8. For example
								// "QUJD" becomes "ABC", while code that does not match is kept as
								// is.
								if (System.Text.RegularExpressions.Regex.IsMatch(ExtractCode.Replace("\r\n", ""), "^([A-Za-z0-9+/]{4})*([A-Za-z0-9+/]{4}|[A-Za-z0-9+/]{3}=|[A-Za-z0-9+/]{2}==)$"))
								{
									byte[] programCodeIsItBase = Convert.FromBase64String(ExtractCode);
									ExtractCode = System.Text.Encoding.UTF8.GetString(programCodeIsItBase);
								}
							}
							// Overwrites the extracted file with the plain code as UTF-8, so the
							// File.Copy below copies the converted text.
							File.WriteAllText(UdtWorkFolder + tempFileName, ExtractCode.Replace("\n", "\r\n"), System.Text.Encoding.UTF8);
						}
                        else if (evbetixType.StartsWith("iaseries.") && (Functions.FileTypeFromReadFileHeader(UdtWorkFolder + tempFileName) == "zip"))
                        {
							// Extract Vsdx
							extension = "vsdx";
						}
						// The target name is the EVBETIX path flattened by fileNameFromEvbetixPath.
						// Overwrite is true, so two objects mapping to the same name leave only
						// the last one.
						File.Copy((UdtWorkFolder + tempFileName), dest + Path.DirectorySeparatorChar + fileNameFromEvbetixPath(EvbetixPath) + "." + extension, true);
					}
					break;
				case 1:
					// Write Xml
					if (File.Exists(XbkWorkFolder + UdtFileName))
					{
						XmlDocument XmlBaseType = new XmlDocument();
						XmlBaseType.XmlResolver = null;
						XmlBaseType.Load(XbkWorkFolder + UdtFileName);
						XmlNodeList UxdProgramFile = XmlBaseType.SelectNodes("//PropertyTab//PropertyGroup//Parameter//InitValue");
						for (int j = 0; j < UxdProgramFile.Count; j++)
						{
							// Only the first InitValue whose parent Parameter has Name "File" is
							// used, because of the break after the write. A missing Name attribute
							// on any earlier parent throws.
							if (UxdProgramFile[j].ParentNode.Attributes["Name"].Value == "File")
							{
								// The Value attribute holds a whole XML document as text, which is
								// parsed again to reach its Code element.
								String uxdProgram = UxdProgramFile[j].Attributes["Value"].Value;
								XmlDocument XmlProgramChecked = new XmlDocument();
								XmlProgramChecked.XmlResolver = null;
								XmlProgramChecked.LoadXml(uxdProgram);
								String programFile = XmlProgramChecked.SelectSingleNode("//Code").InnerText;

								// Unlike the type 0 branch, this list includes the
								// infinity.infinet script types.
								if (evbetixType == "bacnet.b3.script.Program" || evbetixType == "bacnet.b3.script.Function" || evbetixType == "script.Program" || evbetixType == "script.Function" ||
									evbetixType == "infinity.infinet.script.Program" || evbetixType == "infinity.infinet.script.Function")
								{
									if (System.Text.RegularExpressions.Regex.IsMatch(programFile.Replace("\r\n", ""), "^([A-Za-z0-9+/]{4})*([A-Za-z0-9+/]{4}|[A-Za-z0-9+/]{3}=|[A-Za-z0-9+/]{2}==)$"))
									{
										byte[] programCodeIsItBase = Convert.FromBase64String(programFile);
										programFile = System.Text.Encoding.UTF8.GetString(programCodeIsItBase);
									}
								}

								File.WriteAllText(dest + Path.DirectorySeparatorChar + fileNameFromEvbetixPath(EvbetixPath) + "." + extension, programFile.Replace("\n", "\r\n"), System.Text.Encoding.UTF8);
								break;
							}
						}
					}
					break;
				default:
					break;
			}
		}

		/// <summary>
		/// Only a source name ending in ".xml", in any case, is checked; any other name returns
		/// true without reading the file. lastError is written only on failure, so it can hold an
		/// older message after a later success.
		/// </summary>
		public bool TestXml()
		{
			string testSource = XbkWorkFolder + UdtFileName;
			if (testSource.ToLower().EndsWith(".xml"))
			{
				try
				{
					XmlDocument doc = new XmlDocument();
					XmlReaderSettings settings = new XmlReaderSettings { CheckCharacters = true };
					using (XmlReader reader = XmlReader.Create(testSource, settings))
					{
						reader.MoveToContent();

						doc.Load(reader);
						// Pre-Load test if it is Xml or throw
					}
					// In .Net Includes the Xml, if Char is not valid it throws exception,
					// but it does not shows illegal characters!
					XmlConvert.VerifyXmlChars(doc.InnerXml);
				}
				catch (Exception ex)
				{
					lastError = ex.Message;
					return false;
				}
			}
			return true;
		}

		// string methods

		private string fileNameFromEvbetixPath(String file)
		{
			// For example "/Srv/Folder/Obj" becomes "~Srv~Folder~Obj", and the trim gives
			// "Srv~Folder~Obj". A backslash becomes "~~" and a colon "~~~", and tildes at either
			// end are removed.
			char[] charToTrim = { '~' };
			return file.Replace("/", "~").Replace("\\", "~~").Replace(":", "~~~").Trim(charToTrim);
		}

		private string fileNameFromBaseType()
		{
			string fb;
			// For example DbType "private.a.b" gives privatePath + "private/a/b"; any other prefix
			// uses publicPath. The suffix then depends on EvbetixType.
			if (this.DbType.StartsWith("private."))
			{
				fb = privatePath + this.DbType.Replace('.', '/');
			}
			else
			{
				fb = publicPath + this.DbType.Replace('.', '/');
			}
			switch (this.EvbetixType)
			{
				case "tgml.TGML":
					return fb + "___FILE.cdata";
				case "menta.Program":
					return fb + "___AutFile.cdata";
				case "lon.devicetemplates.EmptyXenta":
					return fb + "___MTA.cdata";
				case "lon2.devicetemplates.EmptyXenta":
					return fb + "___MTA.cdata";
				case "script.Program":
					return fb + ".xml";
				case "script.Function":
					return fb + ".xml";
				case "bacnet.b3.script.Program":
					return fb + ".xml";
				case "bacnet.b3.script.Function":
					return fb + ".xml";
				case "lon.network.DeviceTemplate":
					return fb + "___XIF.cdata";
				case "lon2.network.DeviceTemplate":
					return fb + "___XIF.cdata";
				case "iaseries.lon":
					return fb + "___VSDFile.cdata";
				case "iaseries.bacnet":
					return fb + "___VSDFile.cdata";
				case "document.document":
					return fb + "___File.cdata";
				case "bacnet.mpx.program.script.Program":
					return fb + "___CodeFile.cdata";
				case "bacnet.mpx.program.script.Function":
					return fb + "___CodeFile.cdata";
				case "bacnet.mpx.program.fb.Program":
					return fb + "___AutFile.cdata";
				case "infinity.infinet.script.Program":
					return fb + ".xml";
				case "infinity.infinet.script.Function":
					return fb + ".xml";
				// Unknown EVBETIX types give "". ReadFileHeader then opens the bare xbkWorkFolder path
				// and fails.
				default:
					return "";
			}
		}
	}
}
