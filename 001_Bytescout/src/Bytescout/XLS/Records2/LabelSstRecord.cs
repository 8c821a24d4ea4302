namespace Bytescout.XLS.Records2 {
using System;
using System.Text;


	/// <summary>
	/// Implements the 'LABELSST' Record. 
	/// </summary>
	internal class LabelSstRecord : CellRecord {

		internal LabelSstRecord(byte[] data) : 
				this(data, 0) {
		}

		internal LabelSstRecord(byte[] data, uint offset) : 
				base(data, offset) {
		}

		/// <summary>
		/// Index to string from SST table.
		/// </summary>
		public uint SSTIndex {
			get {
				return this.ReadUInt32(6);
			}
		}

		/// <summary>
		/// Returns the text of the cell from the shared string table.
		/// </summary>
		public string GetSharedString(SharedStringTable table) {
			return table.GetString(this.SSTIndex);
		}
	}
}
