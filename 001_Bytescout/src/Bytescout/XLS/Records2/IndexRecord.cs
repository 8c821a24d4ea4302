namespace Bytescout.XLS.Records2 {
    using System.Collections.Generic;

    internal class IndexRecord : BiffRecord {
        internal IndexRecord(byte[] data, uint offset) : 
                base(data, offset) {
        }

        internal IndexRecord(byte[] data) : 
                this(data, 0) {
        }

        /// <summary>
        /// First existing row of the sheet.
        /// </summary>
        public uint FirstExistingRow {
            get {
                return this.ReadUInt32(4);
            }
        }

        /// <summary>
        /// Last existing row of the sheet.
        /// </summary>
        public uint LastExistingRow {
            get {
                return this.ReadUInt32(8);
            }
        }

        /// <summary>
        /// Addresses of the 'DBCell' records, read from offset 16 to the end of the record.
        /// </summary>
        public uint[] DbCellAddresses {
            get {
                int i = this.RecordSize;
                int uStartPos = 16;
                if ((i <= uStartPos)) {
                    return new uint[0];
                }
                System.Collections.Generic.List<uint> offsets = new System.Collections.Generic.List<uint>((i - uStartPos) / 4);
                for (int j = uStartPos; j < i; j = j + 4) {
                    offsets.Add(this.ReadUInt32(j));
                }
                return offsets.ToArray();
            }
        }
    }
}
