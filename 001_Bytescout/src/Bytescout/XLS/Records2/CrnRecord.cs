/*
 * Reads a header holding a 16-bit count at body offset 0 and a 16-bit sheet index at offset 2.
 */
namespace Bytescout.XLS.Records2 {



    /// <summary>
    ///  Implements the 'XCT' Record.
    /// </summary>
	internal class CrnRecord : BiffRecord {
        internal CrnRecord(byte[] data) : 
                this(data, 0) {
        }

        internal CrnRecord(byte[] data, uint offset) : 
                base(data, offset) {
        }

        public ushort CRNCount {
            get {
                return this.ReadUInt16(0);
            }
        }

        /// <summary>
        /// Widened from an unsigned 16-bit read, so the value ranges from 0 to 65535.
        /// </summary>
        public int SheetIndex {
            get {
                return this.ReadUInt16(2);
            }
        }
    }
}
