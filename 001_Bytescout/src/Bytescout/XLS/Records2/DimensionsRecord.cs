namespace Bytescout.XLS.Records2 {


    /// <summary>
    /// Implements the 'Dimensions' Record. This record specifies the boundaries for the rows and columns in the Worksheet/Chartsheet.
    /// </summary>
    internal class DimensionsRecord : BiffRecord {
        internal DimensionsRecord(byte[] data, uint offset) : 
                base(data, offset) {
        }

        internal DimensionsRecord(byte[] data) : 
                this(data, 0) {
        }

        /// <summary>
        /// Smallest row number for the sheet.
        /// </summary>
        public uint FirstRow {
            get {
                return this.ReadUInt32(0);
            }
        }

        /// <summary>
        /// Largest row number for the sheet.
        /// </summary>
        public uint LastRow {
            get {
                return this.ReadUInt32(4);
            }
        }

        /// <summary>
        /// Smallest column number for the sheet.
        /// </summary>
        public ushort FirstColumn {
            get {
                return this.ReadUInt16(8);
            }
        }

        /// <summary>
        /// Largest column number for the sheet.
        /// </summary>
        public ushort LastColumn {
            get {
                return this.ReadUInt16(10);
            }
        }
    }
}
