/*
 * Exposes the leading fields of a BIFF record as seven ushort properties, read from body offsets 0
 * through 12 in steps of 2. Each getter reads the buffer on every access, so the values always
 * reflect the current bytes; nothing is cached or written back.
 */
using Bytescout.XLS;
using System;
namespace Bytescout.XLS.Records2
{
    internal class Window2Record : BiffRecord
    {
        internal Window2Record(byte[] data, uint offset) : base(data, offset)
        {
        }
        internal Window2Record(byte[] data) : this(data, 0u)
        {
        }
        /// <summary>
        /// Returned as the raw ushort, without splitting it into separate bits.
        /// </summary>
        public ushort Flags
        {
            get
            {
                return ReadUInt16(0);
            }
        }
        public ushort FirstVisibleRow
        {
            get
            {
                return ReadUInt16(2);
            }
        }
        public ushort FirstVisibleColumn
        {
            get
            {
                return ReadUInt16(4);
            }
        }
        public ushort GridLineColour
        {
            get
            {
                return ReadUInt16(6);
            }
        }
        public ushort NotUsed1
        {
            get
            {
                return ReadUInt16(8);
            }
        }
        public ushort BreakPreview
        {
            get
            {
                return ReadUInt16(10);
            }
        }
        public ushort NormalView
        {
            get
            {
                return ReadUInt16(12);
            }
        }
    }
}
