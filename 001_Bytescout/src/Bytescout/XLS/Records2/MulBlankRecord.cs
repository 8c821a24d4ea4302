/*
 * Reads the blank cells of one row: a 16-bit XF index per column from body offset 4, and the last
 * column index in the final two bytes.
 */
namespace Bytescout.XLS.Records2 {


    internal class MulBlankRecord : CellRecord {
        internal MulBlankRecord(byte[] data, uint offset) : 
                base(data, offset) {
        }

        internal MulBlankRecord(byte[] data) : 
                this(data, 0) {
        }

        /// <summary>
        /// XF record index.
        /// </summary>
        public ushort GetColumnValue(ushort column) {
            // column is the 0-based column index;
            int i = (4 + (2 
                        * (column - this.ColumnIndex)));
            // For example, first column 3 and column 5 give offset 8; any offset past RecordSize
            // minus 2 returns 0.
            if ((i > (this.RecordSize - 2))) {
                return 0;
            }
            return this.ReadUInt16(i);
        }

        // Last column index.
        public ushort LastColumnIndex {
            get {
                return this.ReadUInt16((this.RecordSize - 2));
            }
        }
    }
}
