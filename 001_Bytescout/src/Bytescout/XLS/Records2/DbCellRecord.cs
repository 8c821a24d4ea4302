namespace Bytescout.XLS.Records2 {
    using System.Collections.Generic;


    /// <summary>
    /// Implements the 'DBCell' Record. This record is used to determine the position of cells within a row.
    /// </summary>
    internal class DbCellRecord : BiffRecord {
        internal DbCellRecord(byte[] data, uint offset) : 
                base(data, offset) {
        }

        internal DbCellRecord(byte[] data) : 
                this(data, 0) {
        }

        /// <summary>
        /// Gets the address of the first 'Row' record of the block.
        /// </summary>
        public int RowAddress {
            get {
                return (this.Offset - this.ReadInt32(0));
            }
        }

        /// <summary>
        /// Gets the addresses of the first cell record of each row.
        /// </summary>
        public uint[] CellAddresses {
            get {
                int baseAddress = (this.RowAddress + 20);
                System.Collections.Generic.List<uint> addrList = new System.Collections.Generic.List<uint>();
                for (int i = 4; (i < this.RecordSize); i = (i + 2)) {
                    addrList.Add(((uint)((baseAddress + this.ReadUInt16(i)))));
                }
                return addrList.ToArray();
            }
        }
    }
}
