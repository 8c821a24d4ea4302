namespace Bytescout.XLS.Records2 {


    /// <summary>
    /// Implements the 'NUMBER' Record. This record represents a double precision floating point.
    /// </summary>
    internal class NumberRecord : CellRecord {
        internal NumberRecord(byte[] data) : 
                this(data, 0) {
        }

        internal NumberRecord(byte[] data, uint offset) : 
                base(data, offset) {
        }

        /// <summary>
        /// Floating point value of the cell.
        /// </summary>
        public double Value {
            get {
                return this.ReadDouble(6);
            }
        }
    }
}
