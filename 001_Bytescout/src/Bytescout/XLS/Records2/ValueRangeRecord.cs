/*
 * Reads a BIFF record that begins with a one-byte last column, a one-byte first column and a
 * ushort row, and keeps the rest of the body as raw cached values.
 */
using System;
namespace Bytescout.XLS.Records2
{
    internal class ValueRangeRecord : BiffRecord
    {
        internal ValueRangeRecord(byte[] data) : this(data, 0u)
        {
        }
        internal ValueRangeRecord(byte[] data, uint offset) : base(data, offset)
        {
        }
        public ushort LastColumn
        {
            get
            {
                return this.ReadByte(0);
            }
        }
        public ushort FirstColumn
        {
            get
            {
                return this.ReadByte(1);
            }
        }
        public ushort Row
        {
            get
            {
                return ReadUInt16(2);
            }
        }
        /// <summary>
        /// Returns a new copy of the body after its first 4 bytes, so a RecordSize of 22 yields 18
        /// bytes; a body of 4 bytes or less gives null, not an empty array.
        /// </summary>
        public byte[] CachedValues
        {
            get
            {
                int size = RecordSize - 4;
                if (size > 0)
                {
                    byte[] values = new byte[size];
                    Buffer.BlockCopy(buffer, bodyOffset + 4, values, 0, size);
                    return values;
                }
                return null;
            }
        }
    }
}
