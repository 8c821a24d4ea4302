/*
 * Reads several numeric cells of one row, stored as 6-byte entries from body offset 4: a 16-bit XF
 * index, then a 32-bit RK value decoded by RkRecord.DecodeRk.
 */
namespace Bytescout.XLS.Records2 {
    internal class MulRkRecord : CellRecord {
        internal MulRkRecord(byte[] data) : base(data, 0) {}
        internal MulRkRecord(byte[] data, uint offset) : base(data, offset) {}

        /// <summary>
        /// XF record index.
        /// </summary>
        /// <param name="column">0-based column index.</param>
        public ushort GetXFormat(ushort column) {  
            // Entry k, the column minus the first column, starts at 4 + 6k; first column 2 and
            // column 4 put the XF at 16 and the RK at 18.
            int i = (int)(4 + (6 
                        * (column - this.ColumnIndex)));
            if ((i > (this.RecordSize - 2))) {
                return 0;
            }
            return this.ReadUInt16(i);
        }
        public double GetNumber(ushort column) {
            int i = 6 + 6 * (column - this.ColumnIndex);
            if ((i > this.RecordSize)) {
                return 0;
            }
            return RkRecord.DecodeRk(ReadUInt32(i));
        }

        // Last column index.
        public ushort LastColumnIndex {
            get {
                return this.ReadUInt16((this.RecordSize - 2));
            }
        }
    }
}
