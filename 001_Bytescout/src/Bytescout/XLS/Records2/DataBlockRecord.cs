namespace Bytescout.XLS.Records2 {


    /// <summary>
    /// Holds a block of record data that continues a preceding record.
    /// </summary>
    internal class DataBlockRecord : BiffRecord {
        internal DataBlockRecord(byte[] data, uint offset) : 
                base(data, offset) {
        }

        internal DataBlockRecord(byte[] data) : 
                this(data, 0) {
        }
    }
}
