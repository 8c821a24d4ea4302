namespace Bytescout.XLS.Records2 {

    /// <summary>
    /// Implements the 'INTEGER' Record. This record represents an integer cell value.
    /// </summary>
    internal class IntegerCellRecord : CellRecord {
        internal IntegerCellRecord(byte[] data) : 
                this(data, 0) {
        }

        internal IntegerCellRecord(byte[] data, uint offset) : 
                base(data, offset) {
        }

        /// <summary>
        /// Integer value of the cell.
        /// </summary>
        public uint Value {
            get {
                return this.ReadUInt16(6);
            }
        }
    }
}
