namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
	using System;
	using System.Data;
	using System.Globalization;
	using System.IO;
	using System.Reflection;

	/// <summary>
	/// Class that reads and sends data from the Network 8000 database to be converted.
	/// </summary>
	public static class NW8000ReadData
	{
		/// <summary>
		/// Opens the database file and transfers the contents to a byte array.
		/// </summary>
		/// <param name="fileName">File to open and read.</param>
		/// <returns>Byte array containing the contents of the database.</returns>
		public static byte[] ReadAllBytes(string fileName)
		{
			byte[] ret;
			if (System.IO.File.Exists(fileName))
			{
				using (FileStream fs = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
				{
					int index = 0;
					// Array length is limited to int, so anything larger than int.MaxValue bytes
					// is refused.
					long fileLength = fs.Length;
					if (fileLength > int.MaxValue)
					{
						throw new IOException("File too long");
					}

					int count = (int)fileLength;
					ret = new byte[count];
					// Stream.Read may return fewer bytes than asked, so this loops until the whole
					// file is read; a zero read means the file got shorter.
					while (count > 0)
					{
						int n = fs.Read(ret, index, count);
						if (n == 0)
						{
							throw new InvalidOperationException("End of file reached before expected");
						}

						index += n;
						count -= n;
					}
				}
			}
			else
			{
				// A missing file yields a one-byte array, which the validity check's index 80 then
				// rejects by throwing.
				ret = new byte[1];
			}

			return ret;
		}

		/// <summary>
		/// Opens the CSV file and transfers the contents to a byte array.
		/// </summary>
		/// <param name="Name">File to open and read.</param>
		/// <returns>Byte array containing the contents of the file.</returns>
		internal static byte[] ReadAllCsvBytes(string Name)
		{
			byte[] embeddedFile;
			Assembly thisExe = Assembly.GetExecutingAssembly();
			string[] resources = thisExe.GetManifestResourceNames();
			foreach (string fname in resources)
			{
				// Matching uses only the suffix, so the first resource whose name ends with Name
				// is chosen, whatever its namespace prefix.
				if (fname.EndsWith(Name))
				{
					using (Stream stream = thisExe.GetManifestResourceStream(fname))
					{
						if (stream == null)
						{
							return null;
						}

						embeddedFile = new byte[stream.Length];
						// A single Read is assumed to fill the buffer; its return count is not
						// checked.
						stream.Read(embeddedFile, 0, embeddedFile.Length);
						return embeddedFile;
					}
				}
			}

			// Returned when no resource matches, so callers get a one-byte array instead of null.
			return new byte[1];
		}

		/// <summary>
		/// Reads the database for some header information used later in the conversion process.
		/// </summary>
		/// <param name="workData">Byte array containing the database.</param>
		/// <returns>An array containing TORRIDOR size, MMI size and architecture mode.</returns>
		public static int[] GetHeaderInformation(byte[] workData)
		{
			int[] result = new int[4];

			// Get TORRIDOR block limit
			result[0] = result[1] = result[2] = 0;
			// Bytes 0 to 2 are ASCII digits read most significant first; "123" gives 123 in
			// result[2].
			for (int i = 0; i < 3; i++)
			{
				result[2] = (result[2] * 10) + (byte)(workData[i] - '0');
			}

			// Get MMI block limit
			for (int i = 3; i < 5; i++)
			{
				result[1] = (result[1] * 10) + (byte)(workData[i] - '0');
			}

			// Get TORRIDOR architecture
			for (int i = 6; i > 4; i--)
			{
				result[3] = (result[3] * 10) + (byte)(workData[i] - '0');
			}

			// The units block offset is looked up only when the architecture value is 0, otherwise
			// result[0] stays 0.
			if (result[3] == 0)
			{
				// TORRIDOR architecture
				result[0] = FindUnitsBlock(workData, 10);
			}

			return result;
		}

		/// <summary>
		/// Read the database for a user information block. Contains customer configuration information.
		/// Is not used in any reports, although it is captured.
		/// </summary>
		/// <param name="workData">Byte array containing the database.</param>
		/// <returns>String containing the customer information.</returns>
		public static string GetUserInformation(byte[] workData)
		{
			char[] bGroup = new char[14];
			int blockPointer = FindUnitsBlock(workData, 5);

			// The 14-character user text starts 16 bytes into the located block.
			blockPointer += 16;
			for (int i = 0; i < 14; i++)
			{
				bGroup[i] = (char)workData[i + blockPointer];
			}

			return new string(bGroup).TrimEnd("\0 ".ToCharArray());
		}

		/// <summary>
		/// Returns a DataTable containing the programmed units and precision.
		/// </summary>
		/// <param name="workData">Pointer to the current database.</param>
		/// <returns>Programmed units and precision.</returns>
		public static DataTable GetAnalogUnits(byte[] workData)
		{
			DataTable analogUnits = new DataTable();
			analogUnits.Locale = CultureInfo.CurrentCulture;
			analogUnits.Columns.Add("Units", typeof(string));
			analogUnits.Columns.Add("Precision", typeof(byte));

			char[] bGroup = new char[6];
			// Each analog entry is 7 bytes: 6 characters of units then a precision byte, giving 32
			// entries in 224 bytes from offset 0x10.
			int blockPointer = FindUnitsBlock(workData, 9) + 0x10;
			for (int units = 0; units < 32; units++)
			{
				DataRow newUnitDefinition = analogUnits.NewRow();
				for (int i = 0; i < 6; i++)
				{
					bGroup[i] = (char)workData[blockPointer];
					blockPointer++;
				}

				newUnitDefinition["Units"] = new string(bGroup).TrimEnd("\0 ".ToCharArray());
				newUnitDefinition["Precision"] = workData[blockPointer++];
				analogUnits.Rows.Add(newUnitDefinition);
				analogUnits.AcceptChanges();
			}

			return analogUnits;
		}

		/// <summary>
		/// Returns a DataTable containing the programmed digital 1 and 0 units.
		/// </summary>
		/// <param name="workData">Pointer to the current database.</param>
		/// <returns>Programmed digital 1 and 0 units.</returns>
		public static DataTable GetDigitalUnits(byte[] workData)
		{
			DataTable digitalUnits = new DataTable();
			digitalUnits.Locale = CultureInfo.CurrentCulture;
			digitalUnits.Columns.Add("Units1", typeof(string));
			digitalUnits.Columns.Add("Units2", typeof(string));

			char[] bGroup = new char[12];
			// Digital entries start at 0xF0, right after the 32 analog entries (0x10 + 224 =
			// 0xF0), each 12 bytes with two 6-character labels.
			int blockPointer = FindUnitsBlock(workData, 9) + 0xf0;
			for (int units = 0; units < 32; units++)
			{
				DataRow newUnitDefinition = digitalUnits.NewRow();
				int bGroupIndex = 0;
				for (int i = 0; i < 6; i++)
				{
					bGroup[bGroupIndex++] = (char)workData[blockPointer];
					blockPointer++;
				}

				newUnitDefinition["Units1"] = new string(bGroup).TrimEnd("\0 ".ToCharArray());

				bGroupIndex = 0;
				for (int i = 0; i < 6; i++)
				{
					bGroup[bGroupIndex++] = (char)workData[blockPointer];
					blockPointer++;
				}

				newUnitDefinition["Units2"] = new string(bGroup).TrimEnd("\0 ".ToCharArray());
				digitalUnits.Rows.Add(newUnitDefinition);
				digitalUnits.AcceptChanges();
			}

			return digitalUnits;
		}

		/// <summary>
		/// Locates the first available block position after the first 128 bytes.
		/// The 128 bytes can contain about twenty interesting items. These can dictate
		/// workarounds or abort the migration process.
		/// </summary>
		/// <param name="workData">Current database to search.</param>
		/// <param name="blockCount">Number of 128 byte blocks to step over.</param>
		/// <returns>The pointer to the centrol block.</returns>
		private static int FindUnitsBlock(byte[] workData, int blockCount)
		{
			// Follows a chain of pointers: each block stores the next block's 32-bit address 5
			// bytes in, starting from offset 0x80. blockCount says how many links to follow, and
			// zero returns 0x80.
			int address = 0x80;
			int temp = 0x80;
			for (int i = 0; i < blockCount; i++)
			{
				address = temp + 5;
				temp = BitConverter.ToInt32(workData, address);
			}

			return temp;
		}
	}
}
