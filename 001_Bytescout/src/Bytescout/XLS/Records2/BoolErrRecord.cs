namespace Bytescout.XLS.Records2 {


    /// <summary>
    /// Implements the 'BOOLERR' Record. This record represents a Boolean or Error value.
    /// </summary>
    internal class BoolErrRecord : CellRecord {
        internal BoolErrRecord(byte[] data) : 
                this(data, 0) {
        }

        internal BoolErrRecord(byte[] data, uint offset) : 
                base(data, offset) {
        }

        /// <summary>
        /// Boolean value to indicate 'TRUE' or 'FALSE', or an error value.
        /// </summary>
        public byte Value {
            get {
                return this.ReadByte(6);
            }
        }

        /// <summary>
        /// Type of 'Value'. 0 = Boolean, 1 = Error code
        /// </summary>
        public byte ValueType {
            get {
                return this.ReadByte(7);
            }
        }
    }
}
