// Stand-in for the SevenZipSharp API subset that 003 BackupRestore calls (namespace SevenZip), outside code not to be
// had here: SevenZipCompressor.CompressFiles and SevenZipExtractor run Debian's 7z program (package p7zip-full or 7zip)
// and report 7z's progress through the same events.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace SevenZip
{
    public enum CompressionLevel { None, Fast, Low, Normal, High, Ultra }

    public enum CompressionMethod { Copy, Deflate, Deflate64, BZip2, Lzma, Lzma2, Ppmd, Default }

    public enum InArchiveFormat { SevenZip, GZip, Zip, BZip2, Tar, XZ }

    public class PercentDoneEventArgs : EventArgs
    {
        public PercentDoneEventArgs(byte percentDone) { PercentDone = percentDone; }
        public byte PercentDone { get; }
    }

    public class ProgressEventArgs : PercentDoneEventArgs
    {
        public ProgressEventArgs(byte percentDone, byte percentDelta) : base(percentDone) { PercentDelta = percentDelta; }
        public byte PercentDelta { get; }
    }

    public class FileNameEventArgs : PercentDoneEventArgs
    {
        public FileNameEventArgs(string fileName, byte percentDone) : base(percentDone) { FileName = fileName; }
        public string FileName { get; }
        public bool Cancel { get; set; }
    }

    public abstract class SevenZipBase
    {
        /// <summary>The 7z program run for every archive operation.</summary>
        public const string Program = "7z";

        /// <summary>Kept for the SevenZipSharp API: the stand-in loads no library; the path only has to exist.</summary>
        public static void SetLibraryPath(string libraryPath)
        {
            if (!File.Exists(libraryPath)) throw new FileNotFoundException("7-Zip library not found", libraryPath);
        }

        internal static string Quote(string arg) => "\"" + arg.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"";

        /// <summary>Runs 7z; onOutput gets stdout as it comes (7z's progress has no line ends). Throws unless 7z exits 0.</summary>
        internal static void Run(IEnumerable<string> args, Action<string> onOutput, Stream stdout = null)
        {
            var psi = new ProcessStartInfo(Program, string.Join(" ", args.Select(Quote)))
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
            };
            using (var p = Process.Start(psi))
            {
                var err = p.StandardError.ReadToEndAsync();
                if (stdout != null)
                {
                    p.StandardOutput.BaseStream.CopyTo(stdout);
                }
                else
                {
                    var buf = new char[4096];
                    int n;
                    while ((n = p.StandardOutput.Read(buf, 0, buf.Length)) > 0) onOutput?.Invoke(new string(buf, 0, n));
                }
                p.WaitForExit();
                if (p.ExitCode != 0) throw new IOException(string.Format("7z exited with code {0}: {1}", p.ExitCode, err.Result.Trim()));
            }
        }
    }

    public class SevenZipCompressor : SevenZipBase
    {
        public CompressionLevel CompressionLevel { get; set; } = CompressionLevel.Normal;
        public CompressionMethod CompressionMethod { get; set; } = CompressionMethod.Default;

        /// <summary>Kept for the SevenZipSharp API; events are raised either way.</summary>
        public bool FastCompression { get; set; }

        public event EventHandler<ProgressEventArgs> Compressing;
        public event EventHandler<FileNameEventArgs> FileCompressionStarted;
        public event EventHandler<EventArgs> FileCompressionFinished;

        private static readonly Regex Percent = new Regex(@"(\d{1,3})%");

        /// <summary>Makes a new 7z archive (replacing one of that name) holding the files under their own names.</summary>
        public void CompressFiles(string archiveName, params string[] fileFullNames)
        {
            if (File.Exists(archiveName)) File.Delete(archiveName);
            var args = new List<string> { "a", "-t7z", "-mx=" + Level(), "-bsp1", "-bso0", "-y" };
            if (CompressionMethod != CompressionMethod.Default) args.Add("-m0=" + CompressionMethod.ToString().ToUpperInvariant());
            args.Add("--");
            args.Add(archiveName);
            args.AddRange(fileFullNames);

            byte done = 0;
            foreach (var f in fileFullNames)
            {
                var started = new FileNameEventArgs(f, done);
                FileCompressionStarted?.Invoke(this, started);
                if (started.Cancel) return;
            }
            Run(args, text =>
            {
                foreach (Match m in Percent.Matches(text))
                {
                    var p = (byte)Math.Min(100, int.Parse(m.Groups[1].Value));
                    if (p <= done) continue;
                    Compressing?.Invoke(this, new ProgressEventArgs(p, (byte)(p - done)));
                    done = p;
                }
            });
            FileCompressionFinished?.Invoke(this, EventArgs.Empty);
        }

        private int Level()
        {
            switch (CompressionLevel)
            {
                case CompressionLevel.None: return 0;
                case CompressionLevel.Fast: return 3;
                case CompressionLevel.Low: return 1;
                case CompressionLevel.High: return 7;
                case CompressionLevel.Ultra: return 9;
                default: return 5;
            }
        }
    }

    public class SevenZipExtractor : SevenZipBase, IDisposable
    {
        private readonly string archive;

        public SevenZipExtractor(string archiveFullName)
        {
            if (!File.Exists(archiveFullName)) throw new FileNotFoundException("Archive not found", archiveFullName);
            archive = archiveFullName;
            var listing = new StringBuilder();
            Run(new[] { "l", "-slt", "--", archive }, s => listing.Append(s));
            var names = new List<string>();
            var inEntries = false;
            foreach (var line in listing.ToString().Split('\n').Select(l => l.TrimEnd('\r')))
            {
                if (line.StartsWith("----------")) inEntries = true;
                else if (!inEntries && line.StartsWith("Type = ")) Format = ToFormat(line.Substring(7).Trim());
                else if (inEntries && line.StartsWith("Path = ")) names.Add(line.Substring(7));
            }
            ArchiveFileNames = new ReadOnlyCollection<string>(names);
        }

        public InArchiveFormat Format { get; }

        public ReadOnlyCollection<string> ArchiveFileNames { get; }

        private static InArchiveFormat ToFormat(string type)
        {
            switch (type.ToLowerInvariant())
            {
                case "7z": return InArchiveFormat.SevenZip;
                case "gzip": return InArchiveFormat.GZip;
                case "zip": return InArchiveFormat.Zip;
                case "bzip2": return InArchiveFormat.BZip2;
                case "tar": return InArchiveFormat.Tar;
                case "xz": return InArchiveFormat.XZ;
                default: throw new NotSupportedException("Archive type " + type);
            }
        }

        /// <summary>Writes the contents of entry index to stream.</summary>
        public void ExtractFile(int index, Stream stream) =>
            Run(new[] { "e", "-so", "-y", "--", archive, ArchiveFileNames[index] }, null, stream);

        /// <summary>Extracts the entries with these indexes into directory, keeping their paths.</summary>
        public void ExtractFiles(string directory, params int[] indexes) =>
            Run(new[] { "x", "-o" + directory, "-y", "--", archive }.Concat(indexes.Select(i => ArchiveFileNames[i])), null);

        /// <summary>Extracts every entry into directory, keeping their paths.</summary>
        public void ExtractArchive(string directory) =>
            Run(new[] { "x", "-o" + directory, "-y", "--", archive }, null);

        public void Dispose() { }
    }
}
