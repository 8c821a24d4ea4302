namespace Bytescout.XLS.Records2 {


    /// <summary>
    /// Base of the records that describe a cell by its row, column and format index.
    /// </summary>
    internal class CellRecord : BiffRecord {
        internal CellRecord(byte[] data, uint offset) : 
                base(data, offset) {
        }

        internal CellRecord(byte[] data) : 
                this(data, 0) {
        }

        /// <summary>
        /// Index to row (0-based).
        /// </summary>
        public ushort RowIndex {
            get {
                return this.ReadUInt16(0);
            }
        }

        /// <summary>
        /// Zero-based index of first defined column in the row.
        /// </summary>
        public ushort ColumnIndex {
            get {
                return this.ReadUInt16(2);
            }
        }

        /// <summary>
        /// Index to the XF record of the cell.
        /// </summary>
        public ushort XFormat {
            get {
                return this.ReadUInt16(4);
            }
        }
    }
}
