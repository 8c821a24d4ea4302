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
                return this.xy(0);
            }
        }

        public ushort LastRowIndex {
            get {
                return this.xy(2);
            }
        }

        public byte FirstColumnIndex {
            get {
                return this.hj(4);
            }
        }

        public byte LastColumnIndex {
            get {
                return this.hj(5);
            }
        }

        public byte NFormulaRec {
            get {
                return this.hj(7);
            }
        }

        public ushort FormulaLength {
            get {
                return this.xy(8);
            }
        }

        public byte[] Formula {
            get {
                return this.hj(8, (this.RecordSize - 8));
            }
        }
    }
}
