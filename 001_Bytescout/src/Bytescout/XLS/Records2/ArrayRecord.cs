/*
 * Exposes the cell range and formula bytes of an ARRAY record, each read on demand from a fixed
 * offset of the record body through the BiffRecord read helpers.
 */
namespace Bytescout.XLS.Records2 {


    /// <summary>
	/// Implements a formula record that applies to a range of cells. 
	/// </summary>
	internal class ArrayRecord : BiffRecord {
        internal ArrayRecord(byte[] data) : 
                this(data, 0) {
        }

        internal ArrayRecord(byte[] data, uint offset) : 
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

        public ushort FormulaLength {
            get {
                return this.ReadUInt16(12);
            }
        }

        /// <summary>
        /// Starts at the same offset as FormulaLength, so the returned bytes begin with that 16-bit
        /// size and then run to the end of the record.
        /// </summary>
        public byte[] Formula {
            get {
                return this.ReadBytes(12, (this.RecordSize - 12));
            }
        }
    }
}
