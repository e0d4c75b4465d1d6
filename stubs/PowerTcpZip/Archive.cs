// Stand-in for the commercial Dart.PowerTCP.Zip component, which cannot be had here. Only the members that
// 008_SolbeNo calls; the zip work is handed on to System.IO.Compression. Entries keep the full path without
// its root ("C:\Data\a.txt" and "/Data/a.txt" both give "Data/a.txt"), so a restore into the root puts the
// files back where they were; a backslash counts as a folder separator, as on Windows.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.IO.Compression;

namespace Dart.PowerTCP.Zip
{
    public enum Overwrite { Never, Always }
    public enum Status { CompressingFile, Saved, Extract }
    public enum ErrorCode { None = 0, FileInUse = 105, FileOpenFailed = 106, SetLastWriteTimeFailed = 300, ArchiveFailed = 400 }

    public class ZipException : Exception
    {
        public ZipException(string message, ErrorCode code, Exception inner = null) : base(message, inner) { ErrorCode = code; }
        public ErrorCode ErrorCode { get; }
    }

    public class BusyException : InvalidOperationException
    {
        public BusyException() : base("An operation is already underway.") { }
    }

    public class ArchiveItem
    {
        internal ArchiveItem(string entryName, string sourcePath, long size)
        {
            int i = entryName.LastIndexOf('/');
            Path = entryName.Substring(0, i + 1);
            Name = entryName.Substring(i + 1);
            SourcePath = sourcePath;
            Size = size;
        }
        public string Path { get; }
        public string Name { get; }
        internal string SourcePath { get; }
        internal long Size { get; }
        internal string EntryName => Path + Name;
    }

    public class ExceptionEventArgs : EventArgs
    {
        public ExceptionEventArgs(ZipException ex) { Exception = ex; }
        public ZipException Exception { get; }
    }

    public class ProgressEventArgs : EventArgs
    {
        public ProgressEventArgs(Status status, ArchiveItem item, long processed, long total)
        { Status = status; Item = item; ProcessedTotalBytes = processed; TotalBytes = total; }
        public Status Status { get; }
        public ArchiveItem Item { get; }
        public long ProcessedTotalBytes { get; }
        public long TotalBytes { get; }
    }

    public delegate void ExceptionEventHandler(object sender, ExceptionEventArgs e);
    public delegate void ProgressEventHandler(object sender, ProgressEventArgs e);

    public class Archive : Component
    {
        private readonly List<ArchiveItem> _items = new List<ArchiveItem>();
        private string _openedZip;
        private volatile bool _abort;

        public event ExceptionEventHandler Exception;
        public event ProgressEventHandler Progress;

        /// <summary>
        /// Kept but never written into the zip by this stub, whereas the component stores it as the
        /// archive comment.
        /// </summary>
        public string Comment { get; set; } = "";
        /// <summary>
        /// Kept but never applied by this stub: Add takes every file it finds, whereas the
        /// component leaves out files matching the pattern.
        /// </summary>
        public string ExcludePattern { get; set; } = "";
        public object SelfExtractConfiguration { get; set; }
        public object SpanConfiguration { get; set; }
        public string TempFileDirectory { get; set; } = "";
        public string VolumeLabel { get; set; } = "";
        public bool IncludeSubs { get; set; }
        public bool PreservePath { get; set; } = true;
        public Overwrite Overwrite { get; set; } = Overwrite.Never;
        public bool Busy { get; private set; }

        public void Clear()
        {
            CheckIdle();
            _items.Clear();
            _openedZip = null;
        }

        public void Abort() { _abort = true; }

        private void CheckIdle() { if (Busy) throw new BusyException(); }

        private static string Local(string path) =>
            path.Replace('\\', System.IO.Path.DirectorySeparatorChar).TrimEnd(System.IO.Path.DirectorySeparatorChar);

        private string EntryName(string file)
        {
            if (!PreservePath) return System.IO.Path.GetFileName(file);
            string full = System.IO.Path.GetFullPath(file);
            return full.Substring(System.IO.Path.GetPathRoot(full).Length).Replace('\\', '/');
        }

        /// <summary>Adds a file, or a folder's files (its subfolders too when IncludeSubs is set).</summary>
        public void Add(string path)
        {
            CheckIdle();
            string p = Local(path);
            if (Directory.Exists(p))
            {
                var files = Directory.GetFiles(p, "*", IncludeSubs ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly);
                Array.Sort(files, StringComparer.Ordinal);
                foreach (string f in files) AddFile(f);
            }
            else if (File.Exists(p)) AddFile(p);
            else throw new ZipException("Cannot find " + path, ErrorCode.FileOpenFailed);
        }

        private void AddFile(string file)
        {
            long size = 0;
            try { size = new FileInfo(file).Length; } catch (IOException) { }
            _items.Add(new ArchiveItem(EntryName(file), file, size));
        }

        /// <summary>Writes the added items to a zip file. A file that cannot be read raises the Exception event
        /// (code 105 when another program holds it) and the rest go on; Abort stops after the current file.</summary>
        public void Zip(string zipFile)
        {
            CheckIdle();
            Busy = true; _abort = false;
            try
            {
                long total = 0, done = 0;
                foreach (var it in _items) total += it.Size;
                using (var fs = new FileStream(Local(zipFile), FileMode.Create, FileAccess.ReadWrite))
                using (var zip = new ZipArchive(fs, ZipArchiveMode.Create))
                {
                    foreach (var it in _items)
                    {
                        if (_abort) break;
                        Progress?.Invoke(this, new ProgressEventArgs(Status.CompressingFile, it, done, total));
                        Stream src;
                        try { src = new FileStream(it.SourcePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite); }
                        catch (Exception ex)
                        {
                            bool inUse = ex is IOException && !(ex is FileNotFoundException) && !(ex is DirectoryNotFoundException);
                            Exception?.Invoke(this, new ExceptionEventArgs(new ZipException(
                                "Unable to open " + it.SourcePath + ": " + ex.Message, inUse ? ErrorCode.FileInUse : ErrorCode.FileOpenFailed, ex)));
                            continue;
                        }
                        using (src)
                        {
                            var entry = zip.CreateEntry(it.EntryName);
                            entry.LastWriteTime = File.GetLastWriteTime(it.SourcePath);
                            using (var dst = entry.Open()) src.CopyTo(dst);
                        }
                        done += it.Size;
                    }
                }
                Progress?.Invoke(this, new ProgressEventArgs(Status.Saved, null, done, total));
            }
            catch (IOException ex) { throw new ZipException(ex.Message, ErrorCode.ArchiveFailed, ex); }
            catch (UnauthorizedAccessException ex) { throw new ZipException(ex.Message, ErrorCode.ArchiveFailed, ex); }
            finally { Busy = false; }
        }

        /// <summary>Opens an existing zip file for Unzip.</summary>
        public void Open(string zipFile)
        {
            CheckIdle();
            string p = Local(zipFile);
            if (!File.Exists(p)) throw new ZipException("Cannot find " + zipFile, ErrorCode.FileOpenFailed);
            _openedZip = p;
        }

        /// <summary>Extracts the opened zip file under the destination folder.</summary>
        public void Unzip(string destination)
        {
            CheckIdle();
            if (_openedZip == null) throw new ZipException("No archive is open.", ErrorCode.FileOpenFailed);
            Busy = true; _abort = false;
            try
            {
                string dest = System.IO.Path.GetFullPath(Local(destination));
                using (var zip = ZipFile.OpenRead(_openedZip))
                {
                    long total = 0, done = 0;
                    foreach (var en in zip.Entries) total += en.Length;
                    foreach (var en in zip.Entries)
                    {
                        if (_abort) break;
                        string name = PreservePath ? en.FullName : en.Name;
                        if (name.Length == 0 || name.EndsWith("/")) continue;
                        string target = System.IO.Path.GetFullPath(System.IO.Path.Combine(dest, name.Replace('/', System.IO.Path.DirectorySeparatorChar)));
                        if (!target.StartsWith(dest, StringComparison.Ordinal)) continue;
                        var item = new ArchiveItem(name, null, en.Length);
                        Progress?.Invoke(this, new ProgressEventArgs(Status.Extract, item, done, total));
                        if (File.Exists(target) && Overwrite != Overwrite.Always) { done += en.Length; continue; }
                        Directory.CreateDirectory(System.IO.Path.GetDirectoryName(target));
                        using (var src = en.Open())
                        using (var dst = new FileStream(target, FileMode.Create, FileAccess.Write)) src.CopyTo(dst);
                        try { File.SetLastWriteTime(target, en.LastWriteTime.DateTime); }
                        catch (Exception ex) { throw new ZipException(ex.Message, ErrorCode.SetLastWriteTimeFailed, ex); }
                        done += en.Length;
                    }
                }
            }
            catch (InvalidDataException ex) { throw new ZipException(ex.Message, ErrorCode.ArchiveFailed, ex); }
            catch (IOException ex) { throw new ZipException(ex.Message, ErrorCode.ArchiveFailed, ex); }
            finally { Busy = false; }
        }
    }
}
