namespace Bytescout.XLS.Records2 {

    /// <summary>
    /// Implements the 'WINDOW1' Record: the workbook window and its selected sheet tab.
    /// </summary>
    internal class WindowRecord : BiffRecord {
        internal WindowRecord(byte[] data) :
                this(data, 0) {
        }

        internal WindowRecord(byte[] data, uint offset) :
                base(data, offset) {
        }

        /// <summary>
        /// Index of the selected (active) sheet.
        /// </summary>
        public ushort ActiveTab {
            get {
                return this.ReadUInt16(10);
            }
            set {
                this.Write(value, 10);
            }
        }
    }
}
