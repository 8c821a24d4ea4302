namespace Bytescout.XLS.Records2 {
    using Bytescout.XLS.Constants;

    /// <summary>
    /// Implements the 'BOF' Record that starts the workbook globals and each sheet substream.
    /// </summary>
    internal class BofRecord : BiffRecord {
        internal BofRecord(byte[] data) :
                this(data, 0) {
        }

        internal BofRecord(byte[] data, uint offset) :
                base(data, offset) {
        }

        /// <summary>
        /// BIFF version: 0x0600 for BIFF8.
        /// </summary>
        public ushort Version {
            get {
                return this.ReadUInt16(0);
            }
        }

        /// <summary>
        /// Type of the substream: workbook globals, worksheet, chart...
        /// </summary>
        public BIFFTYPE Type {
            get {
                return (BIFFTYPE)this.ReadUInt16(2);
            }
        }
    }
}
