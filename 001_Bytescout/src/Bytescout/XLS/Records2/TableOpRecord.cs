/*
 * Exposes the row and column bounds of a TABLEOP record, each read on demand from a fixed offset
 * of the record body through the BiffRecord read helpers.
 */
namespace Bytescout.XLS.Records2 {


    /// <summary>
	/// Implements a record that covers a range of cells. 
	/// </summary>
	internal class TableOpRecord : BiffRecord {
        internal TableOpRecord(byte[] data) : 
                this(data, 0) {
        }

        internal TableOpRecord(byte[] data, uint offset) : 
                base(data, offset) {
        }

        public ushort FirstRowIndex {
            get {
                return this.ReadUInt16(0);
            }
        }

        public ushort LastRowIndex {
            get {
                return this.ReadUInt16(2);
            }
        }

        /// <summary>
        /// The column bounds are single bytes at offsets 4 and 5, after the two 16-bit row bounds.
        /// </summary>
        public byte FirstColumnIndex {
            get {
                return this.ReadByte(4);
            }
        }

        public byte LastColumnIndex {
            get {
                return this.ReadByte(5);
            }
        }
    }
}
