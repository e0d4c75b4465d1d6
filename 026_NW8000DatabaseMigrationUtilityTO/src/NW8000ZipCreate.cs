using System.IO;
using System.IO.Compression;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// Writes the zip file of the migration results.
    /// </summary>
    public class NW8000ZipCreate
    {
        private readonly ZipArchive archive;

        private NW8000ZipCreate(string path)
        {
            this.archive = ZipFile.Open(path, ZipArchiveMode.Create);
        }

        /// <summary>
        /// How a file is stored in the zip.
        /// </summary>
        public enum Compression
        {
            Store,
            Deflate,
        }

        /// <summary>
        /// Creates the zip file; the comment is not stored.
        /// </summary>
        public static NW8000ZipCreate Create(string path, string comment)
        {
            if (File.Exists(path))
            {
                File.Delete(path);
            }

            return new NW8000ZipCreate(path);
        }

        /// <summary>
        /// Adds a file to the zip under the given name; the comment is not stored.
        /// </summary>
        public void AddFile(Compression method, string path, string nameInZip, string comment)
        {
            this.archive.CreateEntryFromFile(path, nameInZip, method == Compression.Deflate ? CompressionLevel.Optimal : CompressionLevel.NoCompression);
        }

        /// <summary>
        /// Writes and closes the zip file.
        /// </summary>
        public void Close()
        {
            this.archive.Dispose();
        }
    }
}
