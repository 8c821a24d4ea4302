namespace Bytescout.XLS.Records2 {

    /// <summary>
    /// Implements the 'ROW' Record.
    /// </summary>
    internal class RowRecord : BiffRecord {
        internal RowRecord(byte[] data) :
                this(data, 0) {
        }

        internal RowRecord(byte[] data, uint offset) :
                base(data, offset) {
        }

        /// <summary>
        /// Index of the row (0-based).
        /// </summary>
        public ushort RowIndex {
            get {
                return this.ReadUInt16(0);
            }
        }

        /// <summary>
        /// Height of the row in twips (bit 15, the default-height flag, masked out).
        /// </summary>
        public ushort RowHeight {
            get {
                return (ushort)(this.ReadUInt16(6) & 0x7FFF);
            }
        }

        /// <summary>
        /// Option flags: outline level, collapsed, hidden, custom height, has a format (0x80).
        /// </summary>
        public ushort Flags {
            get {
                return this.ReadUInt16(12);
            }
        }

        /// <summary>
        /// Index to the XF record of the row, used when Flags has 0x80.
        /// </summary>
        public ushort XFormat {
            get {
                return (ushort)(this.ReadUInt16(14) & 0x0FFF);
            }
        }
    }
}
