// Stand-in for the commercial Chilkat archive library (Zip, Tar, Gzip, ZipEntry, Task) that the xbk Analyzer
// (002_EVBETIXxbkAnalyzer) calls. Only the members the analyzer uses, written from its callers; the real work is
// handed on to SharpZipLib (zip, tar) and System.IO.Compression (gzip). This stand-in holds no licence:
// UnlockComponent always answers false and says why in LastErrorText; the archive calls work regardless.
// LastErrorXml is one <log> element: each failure is a <failed> node holding an <error> and, for a file, a <path>.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using System.Security;
using ICSharpCode.SharpZipLib.Tar;
using ICSharpCode.SharpZipLib.Zip;

namespace Chilkat
{
    /// <summary>Error text, error XML and the unlock answer shared by the three archive classes.</summary>
    public abstract class ArchiveBase
    {
        private readonly StringBuilder errors = new StringBuilder();

        public string LastErrorText { get; protected set; } = "";

        public string LastErrorXml
        {
            get { return "<log>" + errors + "</log>"; }
        }

        public bool UnlockComponent(string unlockCode)
        {
            ClearErrors();
            LastErrorText = GetType().Name + ": this replacement of the Chilkat library has no licence to unlock.";
            return false;
        }

        protected void ClearErrors()
        {
            errors.Clear();
            LastErrorText = "";
        }

        protected void AddError(string message, string path = null)
        {
            errors.Append("<failed>");
            if (path != null)
            {
                errors.Append("<path>" + SecurityElement.Escape(path) + "</path>");
            }
            errors.Append("<error>" + SecurityElement.Escape(message) + "</error></failed>");
            LastErrorText += (path != null ? path + ": " : "") + message + Environment.NewLine;
        }

        /// <summary>Chilkat-style wildcard match over the whole entry name; * spans folders, ? is one character.</summary>
        protected static bool Matches(string name, string pattern)
        {
            if (string.IsNullOrEmpty(pattern))
            {
                return true;
            }
            string rx = "^" + Regex.Escape(pattern).Replace(@"\*", ".*").Replace(@"\?", ".") + "$";
            return Regex.IsMatch(name, rx, RegexOptions.IgnoreCase);
        }

        /// <summary>Writes one entry's content below dir; a failure is recorded with the entry's path.</summary>
        protected bool WriteEntry(string dir, string entryName, bool noAbsolutePaths, Action<Stream> copy)
        {
            string target = null;
            try
            {
                target = TargetPath(dir, entryName, noAbsolutePaths);
                using (FileStream output = File.Create(target))
                {
                    copy(output);
                }
                return true;
            }
            catch (Exception ex)
            {
                AddError(ex.Message, target ?? entryName);
                return false;
            }
        }

        /// <summary>The file an entry is written to below dir, refusing names that would leave it.</summary>
        private static string TargetPath(string dir, string entryName, bool noAbsolutePaths)
        {
            string name = entryName.Replace('\\', '/');
            if (noAbsolutePaths)
            {
                name = name.TrimStart('/');
            }
            string root = Path.GetFullPath(dir);
            string full = Path.GetFullPath(Path.Combine(root, name));
            if (!full.StartsWith(root.TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar, StringComparison.Ordinal))
            {
                throw new IOException("Entry outside of the target folder: " + entryName);
            }
            Directory.CreateDirectory(Path.GetDirectoryName(full));
            return full;
        }
    }

    public class ZipEntry
    {
        internal ZipEntry(ICSharpCode.SharpZipLib.Zip.ZipEntry e)
        {
            FileName = e.Name;
            IsDirectory = e.IsDirectory;
            UncompressedLength = e.Size;
        }

        public string FileName { get; }
        public bool IsDirectory { get; }
        public long UncompressedLength { get; }
    }

    public class Zip : ArchiveBase
    {
        private string zipPath;
        private readonly List<ICSharpCode.SharpZipLib.Zip.ZipEntry> entries = new List<ICSharpCode.SharpZipLib.Zip.ZipEntry>();

        public int OemCodePage { get; set; } = 437;
        public bool VerboseLogging { get; set; }
        public string Comment { get; private set; } = "";
        public bool HasZipFormatErrors { get; private set; }

        public int NumEntries
        {
            get { return entries.Count; }
        }

        public bool OpenZip(string path)
        {
            ClearErrors();
            CloseZip();
            try
            {
                using (ZipFile zf = OpenFile(path))
                {
                    foreach (ICSharpCode.SharpZipLib.Zip.ZipEntry e in zf)
                    {
                        entries.Add(e);
                    }
                    Comment = zf.ZipFileComment ?? "";
                }
                zipPath = path;
                return true;
            }
            catch (Exception ex)
            {
                entries.Clear();
                HasZipFormatErrors = true;
                AddError(ex.Message, path);
                return false;
            }
        }

        public void CloseZip()
        {
            entries.Clear();
            zipPath = null;
            Comment = "";
            HasZipFormatErrors = false;
        }

        public ZipEntry GetEntryByIndex(int index)
        {
            return index >= 0 && index < entries.Count ? new ZipEntry(entries[index]) : null;
        }

        /// <summary>Extracts the entries whose names match the pattern; returns the number of files written, -1 on failure.</summary>
        public int UnzipMatching(string dirPath, string pattern, bool verbose)
        {
            // The verbose argument is ignored here, and the VerboseLogging property is never read.
            // In Chilkat, both add per-file detail to LastErrorText.
            ClearErrors();
            return UnzipWhere(dirPath, pattern);
        }

        /// <summary>Extracts every entry; returns the number of files written, -1 on failure.</summary>
        public int Unzip(string dirPath)
        {
            ClearErrors();
            return UnzipWhere(dirPath, null);
        }

        /// <summary>Extracts every entry; false when any entry failed (the failures are in LastErrorXml).</summary>
        public bool Extract(string dirPath)
        {
            ClearErrors();
            return UnzipWhere(dirPath, null) >= 0 && LastErrorText == "";
        }

        public Task UnzipMatchingAsync(string dirPath, string pattern, bool verbose)
        {
            return new Task(() => UnzipMatching(dirPath, pattern, verbose) > 0);
        }

        private ZipFile OpenFile(string path)
        {
            StringCodec codec;
            try
            {
                codec = StringCodec.FromCodePage(OemCodePage);
            }
            catch (Exception)
            {
                codec = StringCodec.Default;
            }
            return new ZipFile(path, codec);
        }

        private int UnzipWhere(string dirPath, string pattern)
        {
            if (zipPath == null)
            {
                AddError("No zip is open.");
                return -1;
            }
            int count = 0;
            try
            {
                using (ZipFile zf = OpenFile(zipPath))
                {
                    foreach (ICSharpCode.SharpZipLib.Zip.ZipEntry e in zf)
                    {
                        if (!Matches(e.Name, pattern))
                        {
                            continue;
                        }
                        if (!e.IsDirectory && WriteEntry(dirPath, e.Name, true, output =>
                        {
                            using (Stream input = zf.GetInputStream(e))
                            {
                                input.CopyTo(output);
                            }
                        }))
                        {
                            count++;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                HasZipFormatErrors = true;
                AddError(ex.Message, zipPath);
                return -1;
            }
            return count;
        }
    }

    public class Tar : ArchiveBase
    {
        public string UntarFromDir { get; set; } = ".";
        public bool NoAbsolutePaths { get; set; } = true;
        public string MustMatch { get; set; } = "";
        public string UntarMatchPattern { get; set; } = "";

        /// <summary>The listing as &lt;tar&gt;&lt;entry&gt;&lt;filename/&gt;&lt;size/&gt;&lt;/entry&gt;...&lt;/tar&gt;; files only; null when the archive can't be read.</summary>
        public string ListXml(string tarPath)
        {
            ClearErrors();
            StringBuilder sb = new StringBuilder("<tar>");
            try
            {
                ForEachEntry(tarPath, (e, s) =>
                {
                    if (!e.IsDirectory)
                    {
                        sb.Append("<entry><filename>" + SecurityElement.Escape(e.Name) + "</filename><size>" + e.Size + "</size></entry>");
                    }
                });
            }
            catch (Exception ex)
            {
                AddError(ex.Message, tarPath);
                return null;
            }
            return sb.Append("</tar>").ToString();
        }

        /// <summary>
        /// Extracts the files matching UntarMatchPattern, or MustMatch while no UntarMatchPattern is set, to UntarFromDir;
        /// returns their number, -1 on failure.
        /// </summary>
        public int Untar(string tarPath)
        {
            ClearErrors();
            int count = 0;
            try
            {
                ForEachEntry(tarPath, (e, s) =>
                {
                    if (e.IsDirectory || !Matches(e.Name, string.IsNullOrEmpty(UntarMatchPattern) ? MustMatch : UntarMatchPattern))
                    {
                        return;
                    }
                    if (WriteEntry(UntarFromDir, e.Name, NoAbsolutePaths, s.CopyEntryContents))
                    {
                        count++;
                    }
                });
            }
            catch (Exception ex)
            {
                AddError(ex.Message, tarPath);
                return -1;
            }
            return count;
        }

        /// <summary>Reads the whole archive; false when it is truncated or not a tar.</summary>
        public bool VerifyTar(string tarPath)
        {
            ClearErrors();
            try
            {
                long entries = 0;
                ForEachEntry(tarPath, (e, s) =>
                {
                    entries++;
                    s.CopyEntryContents(Stream.Null);
                });
                return entries > 0;
            }
            catch (Exception ex)
            {
                AddError(ex.Message, tarPath);
                return false;
            }
        }

        private static void ForEachEntry(string tarPath, Action<TarEntry, TarInputStream> action)
        {
            using (FileStream fs = File.OpenRead(tarPath))
            using (TarInputStream tin = new TarInputStream(fs, Encoding.UTF8))
            {
                TarEntry e;
                while ((e = tin.GetNextEntry()) != null)
                {
                    action(e, tin);
                }
            }
        }
    }

    public class Gzip : ArchiveBase
    {
        public bool UncompressFile(string srcPath, string destPath)
        {
            ClearErrors();
            try
            {
                using (FileStream input = File.OpenRead(srcPath))
                using (System.IO.Compression.GZipStream gz = new System.IO.Compression.GZipStream(input, System.IO.Compression.CompressionMode.Decompress))
                using (FileStream output = File.Create(destPath))
                {
                    gz.CopyTo(output);
                }
                return true;
            }
            catch (Exception ex)
            {
                AddError(ex.Message, srcPath);
                return false;
            }
        }
    }

    /// <summary>An asynchronous archive call: runs on the thread pool once Run is called.</summary>
    public class Task
    {
        private readonly Func<bool> work;
        private System.Threading.Tasks.Task<bool> running;

        internal Task(Func<bool> work)
        {
            this.work = work;
        }

        public bool Run()
        {
            running = System.Threading.Tasks.Task.Run(work);
            return true;
        }

        public bool Finished
        {
            get { return running != null && running.IsCompleted; }
        }

        public int PercentDone
        {
            // This stub only ever reports 0 or 100, unlike a Chilkat task, which reports
            // intermediate percentages while the operation runs.
            get { return Finished ? 100 : 0; }
        }

        /// <summary>7 = completed, 5 = running, 1 = loaded, 6 = failed.</summary>
        public int StatusInt
        {
            get { return running == null ? 1 : !running.IsCompleted ? 5 : running.IsFaulted ? 6 : 7; }
        }

        public string Status
        {
            get { return StatusInt == 7 ? "completed" : StatusInt == 6 ? "aborted" : StatusInt == 5 ? "running" : "loaded"; }
        }

        public void SleepMs(int ms)
        {
            System.Threading.Thread.Sleep(ms);
        }

        public bool GetResultBool()
        {
            return StatusInt == 7 && running.Result;
        }
    }
}
