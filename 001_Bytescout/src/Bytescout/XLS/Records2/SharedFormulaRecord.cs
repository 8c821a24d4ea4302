/*
 * Reads the cell range a shared formula covers, the count byte at body offset 7, and the formula.
 * The rows are 16-bit fields at offsets 0 and 2, and the columns are single bytes at 4 and 5.
 */
namespace Bytescout.XLS.Records2 {


    /// <summary>
    /// Implements the 'ShrFmla' Record.
    /// </summary>
    internal class SharedFormulaRecord : BiffRecord {
        internal SharedFormulaRecord(byte[] data) : 
                this(data, 0) {
        }

        internal SharedFormulaRecord(byte[] data, uint offset) : 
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

        public byte NFormulaRec {
            get {
                return this.ReadByte(7);
            }
        }

        public ushort FormulaLength {
            get {
                return this.ReadUInt16(8);
            }
        }

        public byte[] Formula {
            get {
                // Starts at offset 8, so the result includes the 16-bit FormulaLength field before
                // the formula tokens and runs to the record end.
                return this.ReadBytes(8, (this.RecordSize - 8));
            }
        }
    }
}
