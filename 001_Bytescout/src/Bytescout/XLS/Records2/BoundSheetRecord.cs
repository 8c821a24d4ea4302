namespace Bytescout.XLS.Records2 {
    using System.Text;

    /// <summary>
    /// Implements the 'BOUNDSHEET' Record: the stream position, visibility, type and name of a sheet.
    /// </summary>
    internal class BoundSheetRecord : BiffRecord {
        private Encoding encoding = Encoding.Unicode;

        internal BoundSheetRecord(byte[] data) :
                this(data, 0) {
        }

        internal BoundSheetRecord(byte[] data, uint offset) :
                base(data, offset) {
        }

        /// <summary>
        /// Internal property used to decode the name: Unicode reads a BIFF8 string, another
        /// encoding a byte-counted string in that encoding.
        /// </summary>
        public Encoding UseEncoding {
            get {
                return this.encoding;
            }
            set {
                this.encoding = value;
            }
        }

        /// <summary>
        /// Stream position of the sheet's BOF record.
        /// </summary>
        public uint StartOffset {
            get {
                return this.ReadUInt32(0);
            }
        }

        /// <summary>
        /// Sheet type: 0 worksheet, 1 macro sheet, 2 chart, 6 VBA module.
        /// </summary>
        public byte Type {
            get {
                return this.ReadByte(5);
            }
        }

        public string SheetName {
            get {
                if (this.encoding == Encoding.Unicode) {
                    return new UnicodeString(this.buffer, (uint)(this.bodyOffset + 6), false).Value;
                }
                return this.encoding.GetString(this.buffer, this.bodyOffset + 7, this.ReadByte(6));
            }
        }
    }
}
