using System;
using System.Collections.Generic;
using System.IO;
using CompoundFile;
using Bytescout.XLS.Constants;

namespace Bytescout.MSCompoundFile
{
    /// <summary>
    /// An OLE compound file: a 512-byte header, then sectors chained through the FAT. Streams
    /// shorter than the mini stream cutoff live in 64-byte sectors of the mini stream, which is the
    /// root entry's own stream, chained through the mini FAT.
    /// </summary>
    public class CompoundFile
    {
        private const uint EndOfChain = 0xFFFFFFFE, FreeSector = 0xFFFFFFFF, FatSector = 0xFFFFFFFD, DifSector = 0xFFFFFFFC;

        internal Stream fileBuffer;
        internal bool IsNewFile;
        internal CompoundHeader HeaderBlock;
        internal FatTable FAT;
        internal MiniFatTable MiniFAT;
        /// <summary>
        /// The mini stream, which holds the sectors the mini FAT chains.
        /// </summary>
        internal Stream MiniSAT;
        internal DirectoryTree Entries;

        /// <summary>
        /// newFile tells that the stream is empty and the file is built from scratch; otherwise
        /// Read loads the file held by the stream.
        /// </summary>
        internal CompoundFile(Stream st, bool newFile)
        {
            fileBuffer = st;
            IsNewFile = newFile;
        }

        /// <summary>
        /// Loads the header, the FAT (with the sectors the DIFAT lists), the directory, the mini
        /// FAT and the mini stream.
        /// </summary>
        internal void Read()
        {
            HeaderBlock = new CompoundHeader(fileBuffer);
            FAT = new FatTable(fileBuffer, HeaderBlock);
            Entries = new DirectoryTree(fileBuffer, FAT, HeaderBlock.SectorSize, HeaderBlock.RootDirectoryEntryStart);
            DirectoryEntry root = Entries.RootEntry;
            if (root.StreamSize > 0)
                MiniSAT = new MemoryStream(new CompoundEntry(fileBuffer, FAT, HeaderBlock.SectorSize, root.StreamFirstSector).ReadAllData());
            if (HeaderBlock.MiniFatSectorCount > 0)
                MiniFAT = new MiniFatTable(new CompoundEntry(fileBuffer, FAT, HeaderBlock.SectorSize, HeaderBlock.MiniFatFirstSector));
        }

        /// <summary>
        /// Writes a file read before: every stream keeps its data unless it was replaced.
        /// </summary>
        internal void WriteToFile2(Stream output)
        {
            WriteNewFile(output);
        }

        /// <summary>
        /// Lays the directory entries out in a new file written to output: the large streams, the
        /// mini stream, the mini FAT, the directory, then the FAT and the DIFAT sectors, all in
        /// 512-byte sectors after the header. Streams shorter than 4096 bytes go to the mini stream.
        /// </summary>
        internal void WriteNewFile(Stream output)
        {
            CompoundHeader header = new CompoundHeader();
            List<DirectoryEntry> entries = Entries.entries;
            for (int i = 1; i < entries.Count; i++)
            {
                if (entries[i].EntryType == STGTY.STGTY_STREAM && entries[i].Storage == null)
                    entries[i].WriteData(ReadStream(entries[i]));
            }

            DirectoryEntry root = Entries.RootEntry;
            root.Storage = null;
            root.StreamSize = 0;
            root.StreamFirstSector = EndOfChain;
            MiniFatTable miniFat = null;
            Entries.BuildMiniFat(ref miniFat, header.MiniStreamCutoff, (ushort)header.MiniSectorSize);

            FatTable fat = new FatTable();
            MemoryStream body = new MemoryStream();
            uint next = 0;
            for (int i = 1; i < entries.Count; i++)
            {
                if (entries[i].EntryType == STGTY.STGTY_STREAM && entries[i].Storage.Length >= header.MiniStreamCutoff)
                {
                    entries[i].StreamSize = (uint)entries[i].Storage.Length;
                    entries[i].StreamFirstSector = PlaceSectors(body, fat, entries[i].Storage.ReadAllData(), ref next);
                }
            }
            if (root.Storage != null)
                root.StreamFirstSector = PlaceSectors(body, fat, root.Storage.ReadAllData(), ref next);

            byte[] miniFatBytes = miniFat.GetMiniFatBytes();
            if (miniFatBytes.Length > 0)
            {
                header.MiniFatSectorCount = (uint)((miniFatBytes.Length + 511) / 512);
                header.MiniFatFirstSector = PlaceSectors(body, fat, Pad(miniFatBytes, 0xFF), ref next);
            }

            MemoryStream directory = new MemoryStream();
            for (int i = 0; i < entries.Count; i++)
                directory.Write(entries[i].ToBytes(), 0, 128);
            while (directory.Length % 512 != 0)
                directory.Write(new DirectoryEntry().ToBytes(), 0, 128);
            header.RootDirectoryEntryStart = PlaceSectors(body, fat, directory.ToArray(), ref next);

            // The FAT also covers its own sectors and those of the DIFAT, so their numbers are
            // found by repeating the count until it no longer grows. A FAT sector lists 128
            // sectors; the header lists the first 109 FAT sectors and each DIFAT sector 127 more.
            uint fatCount = 0, difCount = 0;
            while (true)
            {
                uint needFat = (next + fatCount + difCount + 127) / 128;
                uint needDif = needFat > 109 ? (needFat - 109 + 126) / 127 : 0;
                if (needFat == fatCount && needDif == difCount)
                    break;
                fatCount = needFat;
                difCount = needDif;
            }
            for (uint i = 0; i < fatCount; i++)
                fat.AddSector((int)(next + i), FatSector);
            for (uint i = 0; i < difCount; i++)
                fat.AddSector((int)(next + fatCount + i), DifSector);
            while (fat.FatSectorsCount() < fatCount * 128)
                fat.AddSector(FreeSector);

            header.FatSectorCount = fatCount;
            for (uint i = 0; i < fatCount && i < 109; i++)
                header.HeaderFatSector((int)i, next + i);
            MemoryStream dif = new MemoryStream();
            for (uint k = 0; k < difCount; k++)
            {
                for (uint j = 109 + k * 127; j < 109 + (k + 1) * 127; j++)
                    dif.Write(BitConverter.GetBytes(j < fatCount ? next + j : FreeSector), 0, 4);
                // The last slot of a DIFAT sector holds the number of the next one.
                dif.Write(BitConverter.GetBytes(k + 1 < difCount ? next + fatCount + k + 1 : EndOfChain), 0, 4);
            }
            if (difCount > 0)
            {
                header.DifFirstSector = next + fatCount;
                header.DifSectorCount = difCount;
            }

            output.Write(header.GetHeaderBytes(), 0, 512);
            body.WriteTo(output);
            byte[] fatBytes = fat.GetFatBytes();
            output.Write(fatBytes, 0, fatBytes.Length);
            dif.WriteTo(output);
            output.Flush();
        }

        /// <summary>
        /// Appends data to body in whole sectors, chains them in the FAT and returns the first.
        /// </summary>
        private static uint PlaceSectors(MemoryStream body, FatTable fat, byte[] data, ref uint next)
        {
            byte[] padded = Pad(data, 0);
            uint first = next;
            uint count = (uint)padded.Length / 512;
            for (uint i = 0; i < count; i++)
                fat.AddSector((int)(first + i), i + 1 < count ? first + i + 1 : EndOfChain);
            body.Write(padded, 0, padded.Length);
            next += count;
            return count > 0 ? first : EndOfChain;
        }

        private static byte[] Pad(byte[] data, byte filler)
        {
            byte[] padded = new byte[(data.Length + 511) / 512 * 512];
            for (int i = data.Length; i < padded.Length; i++)
                padded[i] = filler;
            data.CopyTo(padded, 0);
            return padded;
        }

        /// <summary>
        /// The data of a stream of the file read before, from the mini stream or the sectors.
        /// </summary>
        private byte[] ReadStream(DirectoryEntry entry)
        {
            byte[] data = new byte[entry.StreamSize];
            if (entry.StreamSize == 0)
                return data;
            CompoundEntry source = entry.StreamSize < HeaderBlock.MiniStreamCutoff
                ? new CompoundEntry(MiniSAT, MiniFAT, HeaderBlock.MiniSectorSize, entry.StreamFirstSector)
                : new CompoundEntry(fileBuffer, FAT, HeaderBlock.SectorSize, entry.StreamFirstSector);
            Array.Copy(source.ReadAllData(), data, data.Length);
            return data;
        }
    }
}
