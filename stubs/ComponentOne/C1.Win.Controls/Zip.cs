// Stand-in for the ComponentOne zip library (C1.C1Zip), written from the program's calls;
// built on System.IO.Compression.
using System;
using System.IO;
using System.IO.Compression;

namespace C1.C1Zip
{
    /// <summary>An entry of an open zip file.</summary>
    public class C1ZipEntry
    {
        internal readonly ZipArchiveEntry Entry;
        internal C1ZipEntry(ZipArchiveEntry entry) { Entry = entry; }
        public string FileName => Entry.FullName;
        public long SizeUncompressed => Entry.Length;
        public long SizeCompressed => Entry.CompressedLength;
        public DateTime Date => Entry.LastWriteTime.DateTime;
    }

    /// <summary>The entries of an open zip file, found by name.</summary>
    public class C1ZipEntryCollection
    {
        readonly C1ZipFile _zip;
        internal C1ZipEntryCollection(C1ZipFile zip) { _zip = zip; }

        public int Count => _zip.Archive?.Entries.Count ?? 0;

        public C1ZipEntry this[int index] => new C1ZipEntry(_zip.Archive.Entries[index]);

        /// <summary>The entry of that name (case ignored, '\' or '/'), or null.</summary>
        public C1ZipEntry this[string name]
        {
            get
            {
                if (_zip.Archive == null) return null;
                string n = (name ?? "").Replace('\\', '/');
                foreach (var e in _zip.Archive.Entries)
                    if (string.Equals(e.FullName, n, StringComparison.OrdinalIgnoreCase)) return new C1ZipEntry(e);
                return null;
            }
        }

        /// <summary>Writes an entry to a file, replacing it.</summary>
        public void Extract(string entryName, string destFileName)
        {
            var e = this[entryName] ?? throw new FileNotFoundException("Entry not found in zip file", entryName);
            string dir = Path.GetDirectoryName(destFileName);
            if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir);
            e.Entry.ExtractToFile(destFileName, true);
        }
    }

    /// <summary>A zip file opened for reading.</summary>
    public class C1ZipFile : IDisposable
    {
        internal ZipArchive Archive;
        public C1ZipFile() { Entries = new C1ZipEntryCollection(this); }
        public C1ZipEntryCollection Entries { get; }
        public string FileName { get; private set; }

        public void Open(string fileName)
        {
            Close();
            Archive = ZipFile.OpenRead(fileName);
            FileName = fileName;
        }

        public void Close()
        {
            Archive?.Dispose();
            Archive = null;
        }

        public void Dispose() => Close();
    }
}
