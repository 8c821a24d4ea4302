using System;
using System.Text;
using Constants = Bytescout.XLS.Constants;

namespace CompoundFile
{
    /// <summary>
    /// One 128-byte entry of the compound file directory: name, type, colour, the ids of its left
    /// and right siblings and of its child in the red-black tree, and the first sector and size of
    /// its stream. Storage holds the stream's data when it is to be written.
    /// </summary>
    internal class DirectoryEntry
    {
        internal const uint NoStream = 0xFFFFFFFF;

        /// <summary>
        /// The entry as read, so that class id, state bits and times are written back unchanged.
        /// </summary>
        private byte[] data = new byte[128];

        internal string EntryName = string.Empty;
        internal Constants.STGTY EntryType;
        internal Constants.DECOLOR EntryColor;
        internal uint LeftSiblingSid = NoStream;
        internal uint RightSiblingSid = NoStream;
        internal uint ChildSid = NoStream;
        internal DirectoryEntry LeftSibling;
        internal DirectoryEntry RightSibling;
        internal DirectoryEntry Child;
        internal uint StreamFirstSector = 0xFFFFFFFE;
        internal uint StreamSize;
        internal CompoundEntry Storage;

        public DirectoryEntry()
        {
        }

        public DirectoryEntry(byte[] buffer, int offset)
        {
            Buffer.BlockCopy(buffer, offset, data, 0, 128);
            // The name length counts bytes including the terminating null character.
            int nameLength = BitConverter.ToUInt16(data, 64);
            EntryName = Encoding.Unicode.GetString(data, 0, Math.Max(0, Math.Min(nameLength, 64) - 2));
            EntryType = (Constants.STGTY)data[66];
            EntryColor = (Constants.DECOLOR)data[67];
            LeftSiblingSid = BitConverter.ToUInt32(data, 68);
            RightSiblingSid = BitConverter.ToUInt32(data, 72);
            ChildSid = BitConverter.ToUInt32(data, 76);
            StreamFirstSector = BitConverter.ToUInt32(data, 116);
            StreamSize = BitConverter.ToUInt32(data, 120);
        }

        /// <summary>
        /// Replaces the stream's data.
        /// </summary>
        public void WriteData(byte[] value)
        {
            Storage = new CompoundEntry();
            Storage.SetData(value);
        }

        /// <summary>
        /// Replaces the data of a summary information stream.
        /// </summary>
        public PropertySetStream SummaryInformationStruct
        {
            set { Storage = value; }
        }

        /// <summary>
        /// The entry as the 128 bytes of the directory. Names are cut to 31 characters.
        /// </summary>
        public byte[] ToBytes()
        {
            byte[] result = (byte[])data.Clone();
            Array.Clear(result, 0, 64);
            string name = EntryName.Length > 31 ? EntryName.Substring(0, 31) : EntryName;
            Encoding.Unicode.GetBytes(name, 0, name.Length, result, 0);
            BitConverter.GetBytes((ushort)(name.Length == 0 ? 0 : name.Length * 2 + 2)).CopyTo(result, 64);
            result[66] = (byte)EntryType;
            result[67] = (byte)EntryColor;
            BitConverter.GetBytes(LeftSiblingSid).CopyTo(result, 68);
            BitConverter.GetBytes(RightSiblingSid).CopyTo(result, 72);
            BitConverter.GetBytes(ChildSid).CopyTo(result, 76);
            BitConverter.GetBytes(StreamFirstSector).CopyTo(result, 116);
            BitConverter.GetBytes(StreamSize).CopyTo(result, 120);
            BitConverter.GetBytes(0u).CopyTo(result, 124);
            return result;
        }
    }
}
