/*
 * Wraps a BIFF record whose body is a ushort count followed by 6-byte entries, each holding a
 * supporting-book index and a first and last sheet index. The getters each read one field of the
 * entry at index. AddReference grows the record by one entry and rewrites its length and count to
 * match.
 */
using Bytescout.XLS;
using System;
using System.Collections.Generic;
using System.Text;
namespace Bytescout.XLS.Records2
{
    internal class ExternalRefTable : BiffRecord
    {
        internal ExternalRefTable(byte[] data) : this(data, 0u)
        {
        }
        internal ExternalRefTable(byte[] data, uint offset) : base(data, offset)
        {
        }
        /// <summary>
        /// Builds an empty record: type 23, body length 2, count 0.
        /// </summary>
        internal ExternalRefTable()
        {
            buffer = new byte[6];
            BitConverter.GetBytes((ushort)23).CopyTo(buffer, 0);
            BitConverter.GetBytes((ushort)2).CopyTo(buffer, 2);
            BitConverter.GetBytes((ushort)0).CopyTo(buffer, 4);
        }
        public ushort NumberREF
        {
            get
            {
                return ReadUInt16(0);
            }
        }
        /// <summary>
        /// Entry i starts at body offset 2 + 6i, so its first sheet is at 4 + 6i; an index not
        /// below NumberREF returns -1 without reading.
        /// </summary>
        public int GetFirstSheetIndex(ushort index)
        {
            if (index < NumberREF)
            {
                return ReadUInt16(index * 6 + 4);
            }
            return -1;
        }
        public int GetLastSheetIndex(ushort index)
        {
            if (index < NumberREF)
            {
                return ReadUInt16(index * 6 + 6);
            }
            return -1;
        }
        public int GetSupBookIndex(ushort index)
        {
            if (index < NumberREF)
            {
                return ReadUInt16(index * 6 + 2);
            }
            return -1;
        }
        public void AddReference(ushort supBookIndex, ushort firstSheet, ushort lastSheet)
        {
            // Replaces the buffer with a copy 6 bytes longer. Starting from the 6-byte empty
            // record this gives 12 bytes, a length field of 8 and a count of 1, with the new entry
            // in the last six bytes.
            byte[] buffer = new byte[Size + 6];
            Buffer.BlockCopy(this.buffer, Offset, buffer, 0, Size);
            BitConverter.GetBytes((ushort)(buffer.Length - 4)).CopyTo(buffer, 2);
            BitConverter.GetBytes((ushort)(NumberREF + 1)).CopyTo(buffer, 4);
            BitConverter.GetBytes(supBookIndex).CopyTo(buffer, Size);
            BitConverter.GetBytes(firstSheet).CopyTo(buffer, Size + 2);
            BitConverter.GetBytes(lastSheet).CopyTo(buffer, Size + 4);
            this.buffer = buffer;
        }
    }
}
