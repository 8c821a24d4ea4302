/*
 * Reads and builds the parts of an OLE compound file: the 512-byte header, the sector allocation
 * table (FAT), the mini FAT, sector-chain entries and the directory. Loading starts with the
 * header, because FatTable takes its sector size, FAT sector list and DIF fields from it.
 * CompoundEntry then follows a chain through a table and caches its bytes, and DirectoryTree
 * splits that cache into 128-byte entries and links them. For writing, BuildMiniFat packs small
 * streams into one root buffer and fills a MiniFatTable. The header and tables become bytes
 * through GetHeaderBytes, GetFatBytes and GetMiniFatBytes.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Bytescout.XLS;
using Constants = Bytescout.XLS.Constants;

namespace CompoundFile
{
    internal class CompoundHeader
    {
        #region Fields

        /// <summary>
        /// Compared against the first eight header bytes as read by BitConverter.ToUInt64.
        /// </summary>
        private const UInt64 compoundFileSignature = 0xE11AB1A1E011CFD0;

        /// <summary>
        /// Every property reads or writes at a fixed offset in this buffer. GetHeaderBytes hands
        /// out this same array, so later setter calls change bytes already handed out.
        /// </summary>
        private Byte[] headerBuf = new Byte[512];

        #endregion

        #region Constructors

        /// <summary>
        /// Reads the first 512 bytes under a lock on the shared stream. It then rejects the header
        /// with a FormatException if the signature or the byte-order mark does not match.
        /// </summary>
        public CompoundHeader(Stream stream)
        {
            // Read the header.
            lock (stream)
            {
                stream.Seek(0, SeekOrigin.Begin);
                stream.Read(headerBuf, 0, 512);
            }

            if (GetSignature() != compoundFileSignature)
                throw new FormatException("Invalid compound file signature.");

            if (ByteOrder != 0xFFFE)
                throw new FormatException("Invalid byte order specified");
        }

        /// <summary>
        /// Builds a fresh header in the buffer. It writes the signature, the versions, the
        /// byte-order mark at offset 28, the sector shift at 30, the mini sector shift at 32 and
        /// the mini stream cutoff at 56.
        /// </summary>
        public CompoundHeader()
        {
            BitConverter.GetBytes(compoundFileSignature).CopyTo(headerBuf, 0);
            MinorVersion = 0x3E;
            MajorVersion = 3;
            BitConverter.GetBytes((ushort)0xFFFE).CopyTo(headerBuf, 28);
            // A shift of 9 makes SectorSize 1 << 9 = 512, and the shift of 6 on the next line
            // makes MiniSectorSize 64.
            BitConverter.GetBytes((ushort)9).CopyTo(headerBuf, 30);
            BitConverter.GetBytes((ushort)6).CopyTo(headerBuf, 32);
            BitConverter.GetBytes(4096u).CopyTo(headerBuf, 56);
            // 0xFFFFFFFE marks an empty chain here, the same value that ends chains in
            // ReadSectorChain.
            MiniFatFirstSector = 0xFFFFFFFE;
            MiniFatSectorCount = 0;
            DifFirstSector = 0xFFFFFFFE;
            DifSectorCount = 0;
            // The 109 four-byte slots start at offset 76 and end exactly at 76 + 109 * 4 = 512.
            // All of them start as 0xFFFFFFFF, the value that FatTable stops on.
            for (int i = 0; i < 109; i++)
                HeaderFatSector(i, 0xFFFFFFFF);
        }

        #endregion

        #region Public properties

        public UInt64 GetSignature()
        {
            return BitConverter.ToUInt64(headerBuf, 0);
        }

        public Guid ClassId
        {
            get
            {
                Byte[] guid = new Byte[16];
                Buffer.BlockCopy(headerBuf, 8, guid, 0, 16);
                return new Guid(guid);
            }
        }

        public ushort MinorVersion
        {
            get { return (BitConverter.ToUInt16(headerBuf, 24)); }
            set { BitConverter.GetBytes(value).CopyTo(headerBuf, 24); }
        }

        public ushort MajorVersion
        {
            get { return (BitConverter.ToUInt16(headerBuf, 26)); }
            set { BitConverter.GetBytes(value).CopyTo(headerBuf, 26); }
        }

        public ushort ByteOrder
        {
            get { return (BitConverter.ToUInt16(headerBuf, 28)); }
        }

        public uint SectorSize
        {
            // The header stores a power-of-two exponent, not a byte count.
            get { return 1u << BitConverter.ToUInt16(headerBuf, 30); }
        }

        public uint MiniSectorSize
        {
            get { return 1u << BitConverter.ToUInt16(headerBuf, 32); }
        }

        public uint FatSectorCount
        {
            get { return (BitConverter.ToUInt32(headerBuf, 44)); }
            set { BitConverter.GetBytes(value).CopyTo(headerBuf, 44); }
        }

        public uint RootDirectoryEntryStart
        {
            get { return (BitConverter.ToUInt32(headerBuf, 48)); }
            set { BitConverter.GetBytes(value).CopyTo(headerBuf, 48); }
        }

        public uint MiniStreamCutoff
        {
            get { return (BitConverter.ToUInt32(headerBuf, 56)); }
        }

        public uint MiniFatFirstSector
        {
            get { return (BitConverter.ToUInt32(headerBuf, 60)); }
            set { BitConverter.GetBytes(value).CopyTo(headerBuf, 60); }
        }

        public uint MiniFatSectorCount
        {
            get { return (BitConverter.ToUInt32(headerBuf, 64)); }
            set { BitConverter.GetBytes(value).CopyTo(headerBuf, 64); }
        }

        public uint DifFirstSector
        {
            get { return (BitConverter.ToUInt32(headerBuf, 68)); }
            set { BitConverter.GetBytes(value).CopyTo(headerBuf, 68); }
        }

        public uint DifSectorCount
        {
            get { return (BitConverter.ToUInt32(headerBuf, 72)); }
            set { BitConverter.GetBytes(value).CopyTo(headerBuf, 72); }
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Valid indexes are 0 to 108. A higher index runs past the 512-byte buffer and
        /// BitConverter throws.
        /// </summary>
        public uint HeaderFatSector(int index)
        {
            return BitConverter.ToUInt32(headerBuf, 76 + (index * 4));
        }

        public void HeaderFatSector(int index, uint value)
        {
            BitConverter.GetBytes(value).CopyTo(headerBuf, 76 + (index * 4));
        }

        public byte[] GetHeaderBytes()
        {
            return headerBuf;
        }

        #endregion
    }

    /// <summary>
    /// fatSectors holds one uint per sector, giving the index of the next sector in that sector's
    /// chain or a special marker value.
    /// </summary>
    internal abstract class SectorTable
    {
        #region Fat sector data

        protected List<uint> fatSectors;
        protected int fatEntryCount;

        #endregion
        #region Common methods

        public abstract uint GetNextSector(uint sector);

        public abstract void AddSector(uint value);

        public abstract void AddSector(int sector, uint value);

        public abstract void ClearFat();

        public abstract int FatSectorsCount();

        #endregion
    }

    internal class FatTable : SectorTable
    {
        #region Fields

        private Stream FileStream;
        private List<uint> dFATSIDList;
        private int dFATSIDCount;
        private int sectorSize;
        internal bool IsModified = false;

        #endregion

        #region Constructors

        /// <summary>
        /// Collects the list of FAT sector numbers: up to 109 come from the header, and the rest
        /// come from the DIF chain. It then reads each of those sectors and decodes them into the
        /// fatSectors entries.
        /// </summary>
        public FatTable(Stream file, CompoundHeader header)
        {
            FileStream = file;

            lock (FileStream)
            {
                sectorSize = (int)header.SectorSize;

                dFATSIDList = new List<uint>((int)Math.Min(header.FatSectorCount, 109u));
                // An upper bound on how many FAT sectors the file can hold, used to reject a
                // corrupt DIF chain.
                long fileSectorCount = FileStream.Length / sectorSize;

                for (int i = 0; i < header.FatSectorCount && i < 109; i++)
                    dFATSIDList.Add(header.HeaderFatSector(i));

                uint nextSID, prevSID = 0;
                uint difCount = header.DifSectorCount;

                if (difCount != 0)
                {
                    uint dif = header.DifFirstSector;
                    Byte[] dFAT = new Byte[sectorSize];
                    UInt32 prevDif = 0;

                    // Each DIF sector gives entries from offsets 0 to 504, which is 127 values for
                    // a 512-byte sector. The value at offset 508 becomes the next DIF sector while
                    // DIF sectors remain. On the last DIF sector, that value is added to the FAT
                    // list instead.
                    while (difCount > 0)
                    {
                        dFATSIDList.Capacity += 128;
                        // Seeks only when this sector does not directly follow the previous one,
                        // so runs of adjacent sectors are read sequentially. The +1 skips the
                        // header block at the start of the file.
                        if (prevDif == 0 || dif - prevDif != 1)
                            FileStream.Seek((long)(dif + 1) * sectorSize, SeekOrigin.Begin);
                        prevDif = dif;
                        FileStream.Read(dFAT, 0, sectorSize);

                        int entry = 0;
                        nextSID = BitConverter.ToUInt32(dFAT, entry);
                        while (entry < 508 && nextSID != 0xFFFFFFFF)
                        {
                            dFATSIDList.Add(nextSID);
                            entry += 4;
                            nextSID = BitConverter.ToUInt32(dFAT, entry);
                        }
                        if (dFATSIDList.Count > fileSectorCount)
                            throw new FormatException("Invalid FAT sector count.");
                        // A 0xFFFFFFFF entry ends the FAT sector list early, even if the header's
                        // DIF count says more sectors follow.
                        if (nextSID == 0xFFFFFFFF)
                            break;

                        if (difCount-- > 1)
                            dif = nextSID;
                        else
                        {
                            dFATSIDList.Add(nextSID);
                            break;
                        }
                    }
                }

                dFATSIDCount = dFATSIDList.Count;

                nextSID = 0;
                prevSID = 0;

                Byte[] fatBuf = new Byte[sectorSize];

                // Concatenates all FAT sectors in list order, then splits the bytes into four-byte
                // entries. For example, two 512-byte FAT sectors give 1024 bytes and 256 entries,
                // with entry n describing sector n.
                using (MemoryStream fat = new MemoryStream(sectorSize * dFATSIDCount))
                {
                    for (int i = 0; i < dFATSIDCount; i++)
                    {
                        nextSID = dFATSIDList[i];
                        if (prevSID == 0 || nextSID - prevSID != 1)
                            FileStream.Seek((long)(nextSID + 1) * sectorSize, SeekOrigin.Begin);
                        prevSID = nextSID;
                        FileStream.Read(fatBuf, 0, sectorSize);
                        fat.Write(fatBuf, 0, sectorSize);
                    }
                    fat.Seek(0, SeekOrigin.Begin);
                    BinaryReader br = new BinaryReader(fat);
                    fatEntryCount = (int)fat.Length / 4;
                    fatSectors = new List<uint>(fatEntryCount);
                    for (int i = 0; i < fatEntryCount; ++i)
                    {
                        fatSectors.Add(br.ReadUInt32());
                    }
                    br.Close();
                    fat.Close();
                }
            }
        }

        public FatTable()
        {
            fatEntryCount = 0;
            fatSectors = new List<uint>();
        }

        #endregion

        #region Helper methods

        /// <summary>
        /// Returns the successor of a sector. It throws if the sector is past the table, or if the
        /// entry holds 0xFFFFFFFD or 0xFFFFFFFC, which the code treats as sectors belonging to the
        /// FAT area.
        /// </summary>
        public override uint GetNextSector(uint sector)
        {
            if (fatSectors.Count <= sector)
                throw new ArgumentOutOfRangeException("Oops! There's no such sector in FAT.");

            uint nextSector = fatSectors[(int)sector];

            if (nextSector == 0xFFFFFFFD || nextSector == 0xFFFFFFFC)
                throw new InvalidOperationException("Oops! Trying to read stream from FAT area.");

            return nextSector;
        }

        /// <summary>
        /// Unlike GetNextSector, this returns the raw entry and does not reject any marker values.
        /// </summary>
        public uint GetFatEntry(int index)
        {
            if (index >= fatSectors.Count)
                throw new ArgumentOutOfRangeException("Oops! There's no such sector in FAT.");

            return fatSectors[index];
        }

        #region Set value into FAT

        public override void AddSector(uint value)
        {
            fatSectors.Add(value);
        }

        /// <summary>
        /// Overwrites an existing entry in place. An index past the end is first padded with
        /// 0xFFFFFFFF entries. For example, with 3 entries and sector 5, it adds entries 3, 4 and
        /// 5, then sets entry 5. Only this growing path sets IsModified.
        /// </summary>
        public override void AddSector(int sector, uint value)
        {
            if (sector < fatSectors.Count)
            {
                fatSectors[sector] = value;
                return;
            }

            while (sector >= fatSectors.Count)
                fatSectors.Add(0xFFFFFFFF);
            fatSectors[sector] = value;

            IsModified = true;
        }

        public override void ClearFat()
        {
            fatSectors.Clear();
            dFATSIDList.Clear();
        }

        #endregion

        /// <summary>
        /// The number of FAT sectors found while loading. AddSector does not change it.
        /// </summary>
        public int SectorsForFat
        {
            get { return dFATSIDCount; }
        }

        public override int FatSectorsCount()
        {
            return fatSectors.Count;
        }

        #endregion

        #region Methods for compound file storage

        /// <summary>
        /// Writes each entry as four bytes in table order, with no padding to a whole sector. For
        /// example, 130 entries give 520 bytes.
        /// </summary>
        public byte[] GetFatBytes()
        {
            List<byte> data = new List<byte>();

            for (int i = 0; i < fatSectors.Count; ++i)
            {
                data.AddRange(BitConverter.GetBytes(fatSectors[i]));
            }

            return data.ToArray();
        }
        #endregion
    }

    internal class MiniFatTable : SectorTable
    {
        #region Constructors

        public MiniFatTable()
        {
            fatEntryCount = 0;
            fatSectors = new List<uint>();
        }

        /// <summary>
        /// Reads the whole sector chain of the given entry and decodes it into four-byte mini FAT
        /// entries, in the same way as the FatTable constructor.
        /// </summary>
        public MiniFatTable(CompoundEntry sectors)
        {
            MemoryStream fat = new MemoryStream(sectors.ReadSectorChain());
            BinaryReader reader = new BinaryReader(fat);
            fatEntryCount = (int)fat.Length / 4;
            fatSectors = new List<uint>(fatEntryCount);
            for (int i = 0; i < fatEntryCount; ++i)
            {
                fatSectors.Add(reader.ReadUInt32());
            }
            reader.Close();
            fat.Close();
        }

        #endregion

        #region Interface functions

        public override uint GetNextSector(uint sector)
        {
            if (fatSectors.Count <= sector)
                throw new ArgumentOutOfRangeException("Oops! There's no such sector in mini FAT.");

            uint nextSector = fatSectors[(int)sector];

            if (nextSector == 0xFFFFFFFD || nextSector == 0xFFFFFFFC)
                throw new InvalidOperationException("Oops! Trying to read stream from mini FAT area.");

            return nextSector;
        }

        #region Set value into FAT

        public override void AddSector(uint value)
        {
            fatSectors.Add(value);
        }

        /// <summary>
        /// Pads with 0xFFFFFFFF up to the requested index, then sets it. The mini table keeps no
        /// modified flag.
        /// </summary>
        public override void AddSector(int sector, uint value)
        {
            while (sector >= fatSectors.Count)
                fatSectors.Add(0xFFFFFFFF);
            fatSectors[sector] = value;
        }

        public override void ClearFat()
        {
            fatSectors.Clear();
        }

        #endregion

        public override int FatSectorsCount()
        {
            return fatSectors.Count;
        }

        #endregion

        #region Methods for compound file storage

        public byte[] GetMiniFatBytes()
        {
            List<byte> data = new List<byte>();

            for (int i = 0; i < fatSectors.Count; ++i)
            {
                data.AddRange(BitConverter.GetBytes(fatSectors[i]));
            }

            return data.ToArray();
        }

        #endregion
    }

    /// <summary>
    /// Has two modes. An entry backed by a sector chain in the compound stream reads that chain
    /// eagerly into cachedData. An entry made with the parameterless constructor is an in-memory
    /// buffer that AppendData fills.
    /// </summary>
    internal class CompoundEntry
    {
        #region Constructors

        public CompoundEntry(Stream CFStream, SectorTable FAT, uint SectorSize, uint StartSector)
        {
            compoundStream = CFStream;
            fat = FAT;
            sectorSizeBytes = (int)SectorSize;
            startSector = StartSector;
            cachedData = ReadSectorChain();
        }

        /// <summary>
        /// No sector table or sector size is set here, so this instance serves as a MemoryStream
        /// buffer, not as a chain reader.
        /// </summary>
        public CompoundEntry()
        {
            compoundStream = new MemoryStream();
            startSector = 0;
        }
        #endregion

        #region Common public methods

        public uint BaseSector
        {
            get { return startSector; }
        }

        public uint SectorSize
        {
            get { return (uint)sectorSizeBytes; }
        }

        /// <summary>
        /// Follows the chain from startSector, reading one whole sector per link, until the next
        /// pointer is 0xFFFFFFFE. For example, with 512-byte sectors, the chain 5→6→9→end seeks at
        /// 5, reads 6 right after it, seeks again at 9, and returns 1536 bytes. The length is
        /// always a multiple of the sector size.
        /// </summary>
        public byte[] ReadSectorChain()
        {
            uint pos = startSector, prevpos = 0;
            byte[] tmpbuf = new byte[sectorSizeBytes];
            // Regular FAT sector numbers are shifted by one block to skip the header. Sectors from
            // a mini table are counted from the start of the stream.
            int fatOffset = fat is MiniFatTable ? 0 : 1;
            int chainLength = 0;
            // A chain cannot have more links than the table has entries, so exceeding that count
            // means a cycle or corruption and causes a FormatException.
            int maxChainLength = fat.FatSectorsCount();

            using (MemoryStream buf = new MemoryStream(sectorSizeBytes * 8))
            {
                lock (compoundStream)
                {
                    uint nextpos;
                    do
                    {
                        if (++chainLength > maxChainLength)
                            throw new FormatException("Invalid sector chain.");
                        if (prevpos == 0 || pos - prevpos != 1)
                            compoundStream.Seek((long)(pos + fatOffset) * sectorSizeBytes, SeekOrigin.Begin);
                        prevpos = pos;
                        compoundStream.Read(tmpbuf, 0, sectorSizeBytes);
                        buf.Write(tmpbuf, 0, sectorSizeBytes);
                        nextpos = fat.GetNextSector(pos);
                        pos = nextpos;
                    } while (nextpos != 0xFFFFFFFE);
                }
                byte[] data = buf.ToArray();
                buf.Close();

                return data;
            }
        }

        /// <summary>
        /// Writes at the stream's current position. For the buffer mode, the position stays at the
        /// end after each write, so successive calls add data one after another.
        /// </summary>
        public void AppendData(byte[] data)
        {
            compoundStream.Write(data, 0, data.Length);
        }

        /// <summary>
        /// Chain-backed entries report the cached length, which is rounded up to whole sectors, not
        /// a stored stream size.
        /// </summary>
        public int Length
        {
            get
            {
                if (cachedData != null)
                    return cachedData.Length;
                return (int)(compoundStream.Length);
            }
        }
        #endregion

        #region CfStream Source data

        /// <summary>
        /// Returns the cached array itself when one exists. Otherwise it copies the whole stream
        /// from the start, leaving the position at the end so later appends still go to the end.
        /// </summary>
        public byte[] ReadAllData()
        {
            if (cachedData != null)
                return cachedData;

            byte[] buf = new byte[compoundStream.Length];
            compoundStream.Seek(0, SeekOrigin.Begin);
            compoundStream.Read(buf, 0, (int)compoundStream.Length);

            return buf;
        }

        /// <summary>
        /// Replaces what Length and ReadAllData report. The underlying stream is not changed.
        /// </summary>
        public void SetData(byte[] value)
        {
            cachedData = value;
        }
        #endregion

        #region Fields

        protected Stream compoundStream;
        protected SectorTable fat;
        protected int sectorSizeBytes;
        protected uint startSector;
        protected byte[] cachedData;
        #endregion
    }

    internal class DirectoryTree : CompoundEntry
    {
        #region Fields
        internal List<DirectoryEntry> entries;	// Directory entry data
        #endregion

        #region Constructors

        /// <summary>
        /// A new tree holds only a black root storage entry at index 0, which RootEntry checks
        /// first.
        /// </summary>
        public DirectoryTree()
        {
            entries = new List<DirectoryEntry>();
            DirectoryEntry root = new DirectoryEntry();
            root.EntryName = "Root Entry";
            root.EntryType = Constants.STGTY.STGTY_ROOT;
            root.EntryColor = Constants.DECOLOR.DECOLOR_BLACK;
            entries.Add(root);
        }

        /// <summary>
        /// Splits the cached chain into 128-byte entries, so each 512-byte sector gives four
        /// entries. A second pass then turns the child and sibling indexes into object references.
        /// The pass runs after every entry exists, because links can point forward, and 0xFFFFFFFF
        /// means no link.
        /// </summary>
        public DirectoryTree(Stream FileStream, FatTable FAT, uint SectorSize, uint StartSector) :
            base(FileStream, FAT, SectorSize, StartSector)
        {
            entries = new List<DirectoryEntry>();
            for (int i = 0; i < cachedData.Length; i += 128)
                entries.Add(new DirectoryEntry(cachedData, i));
            int count = entries.Count;
            DirectoryEntry entry;
            // Linking all direcory entries to represent a "Red-Black tree(one of the balanced binary tree)" structure in memory
            for (int i = 0; i < count; i++)
            {
                entry = entries[i];
                if (entry.ChildSid != 0xFFFFFFFF)
                    entry.Child = GetLinkedEntry(entry.ChildSid, count);

                if (entry.LeftSiblingSid != 0xFFFFFFFF)
                    entry.LeftSibling = GetLinkedEntry(entry.LeftSiblingSid, count);

                if (entry.RightSiblingSid != 0xFFFFFFFF)
                    entry.RightSibling = GetLinkedEntry(entry.RightSiblingSid, count);
            }
        }

        #endregion

        /// <summary>
        /// Rejects any link index outside the parsed entries with a FormatException, not an index
        /// error.
        /// </summary>
        private DirectoryEntry GetLinkedEntry(uint sid, int count)
        {
            if (sid >= (uint)count)
                throw new FormatException("Invalid directory entry index.");
            return entries[(int)sid];
        }

        #region Public methods

        /// <summary>
        /// Returns the first entry whose name matches exactly with a case-sensitive comparison, or
        /// null if none matches.
        /// </summary>
        public DirectoryEntry FindEntry(string entryname)
        {
            foreach (DirectoryEntry entry in entries)
                if (entry.EntryName == entryname)
                    return entry;

            return null;
        }
        #endregion

        #region Public properties

        /// <summary>
        /// Tries index 0 first, then scans all entries for a root type. It throws if no entry has
        /// that type.
        /// </summary>
        public DirectoryEntry RootEntry
        {
            get
            {
                if (entries[0].EntryType == Constants.STGTY.STGTY_ROOT)
                    return entries[0];
                else
                {
                    foreach (DirectoryEntry entry in entries)
                        if (entry.EntryType == Constants.STGTY.STGTY_ROOT)
                            return entry;
                }

                throw new Exception("Root Entry not found");
            }
        }

        public DirectoryEntry SummaryInformation
        {
            get
            {
                return FindEntry("\x5SummaryInformation");
            }
        }
        #endregion

        #region API methods

        /// <summary>
        /// The returned list index is where the new entry sits. No child or sibling links are set
        /// here.
        /// </summary>
        public int AddEntry(CompoundEntry storage, string name, Constants.STGTY type)
        {
            DirectoryEntry entry = new DirectoryEntry();
            entry.Storage = storage;
            entry.EntryName = name;
            entry.EntryType = type;
            entries.Add(entry);
            return entries.Count - 1;
        }
        #endregion

        #region api for compound file storage

        // Collect the opened stream into root storage with custom sector size
        public void BuildMiniFat(ref MiniFatTable fat, uint MiniCutoff, ushort paddingBy)
        {
            // Reuses the caller's table after clearing it, or creates one. Because of ref, a new
            // table replaces the caller's null reference.
            if (fat == null)
                fat = new MiniFatTable();
            else
                fat.ClearFat();

            DirectoryEntry rootEntry = RootEntry;

            CompoundEntry rootStorage = new CompoundEntry();
            int index = 0;

            // Collecting all mini stream from all entries into root storage
            for (int i = 1; i < entries.Count; i++)
            {
                // Only stream entries with storage and a length below MiniCutoff go into the root
                // buffer. Each stream is padded to a multiple of paddingBy, so every stream starts
                // on a mini sector boundary.
                if (entries[i].EntryType == Constants.STGTY.STGTY_STREAM &&
                    (entries[i].Storage != null && entries[i].Storage.Length < MiniCutoff))
                {
                    rootStorage.AppendData(entries[i].Storage.ReadAllData());
                    if ((entries[i].Storage.Length % paddingBy) != 0)
                    {
                        byte[] padding = new byte[paddingBy - (entries[i].Storage.Length % paddingBy)];
                        rootStorage.AppendData(padding);
                    }
                    // For example, with paddingBy 64, a 100-byte stream gets 28 bytes of padding
                    // and 2 sectors. The mini FAT then gets index+1 followed by 0xFFFFFFFE, and
                    // index advances by 2. An empty stream gets 0xFFFFFFFE as its first sector and
                    // no mini FAT entries.
                    entries[i].StreamFirstSector = entries[i].Storage.Length > 0 ? (uint)index : 0xFFFFFFFE;
                    entries[i].StreamSize = (uint)entries[i].Storage.Length;
                    int sectors = BiffExport.MathHelper.CeilDivide((int)entries[i].StreamSize, paddingBy);
                    for (int j = 0; j < sectors - 1; ++j)
                    {
                        fat.AddSector((uint)(index + j + 1));
                    }
                    if (sectors > 0)
                        fat.AddSector(0xFFFFFFFE);
                    index += sectors;
                }
            }
            // If no stream qualified, the root entry keeps its previous storage and size.
            if (rootStorage.Length > 0)
            {
                rootEntry.Storage = rootStorage;
                rootEntry.StreamSize = (uint)rootStorage.Length;
            }
        }
        #endregion
    }
}
