using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;

namespace Ionic.Utils.Zip
{
    /// <summary>
    /// A zip archive read whole into memory, so the file is free again once Read returns.
    /// </summary>
    internal class ZipFile : IEnumerable<ZipEntry>
    {
        private readonly List<ZipEntry> entries = new List<ZipEntry>();

        public static ZipFile Read(string fileName)
        {
            ZipFile zip = new ZipFile();
            ZipArchive archive = new ZipArchive(new MemoryStream(File.ReadAllBytes(fileName)), ZipArchiveMode.Read);
            foreach (ZipArchiveEntry entry in archive.Entries)
            {
                zip.entries.Add(new ZipEntry(entry));
            }
            return zip;
        }

        public IEnumerator<ZipEntry> GetEnumerator()
        {
            return entries.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>
    /// One entry of a ZipFile.
    /// </summary>
    internal class ZipEntry
    {
        private readonly ZipArchiveEntry entry;

        internal ZipEntry(ZipArchiveEntry entry)
        {
            this.entry = entry;
        }

        /// <summary>
        /// Path of the entry inside the archive, with '/' between folders.
        /// </summary>
        public string FileName
        {
            get { return entry.FullName; }
        }

        /// <summary>
        /// Writes the entry under the directory, creating the folders of its path.
        /// </summary>
        public void Extract(string directory)
        {
            string target = Path.Combine(directory, entry.FullName.Replace('/', Path.DirectorySeparatorChar));
            if (entry.FullName.EndsWith("/"))
            {
                Directory.CreateDirectory(target);
                return;
            }
            Directory.CreateDirectory(Path.GetDirectoryName(target));
            using (Stream input = entry.Open())
            using (FileStream output = new FileStream(target, FileMode.Create, FileAccess.Write))
            {
                input.CopyTo(output);
            }
        }
    }
}
