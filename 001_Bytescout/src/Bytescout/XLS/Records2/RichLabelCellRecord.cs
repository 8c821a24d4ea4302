namespace Bytescout.XLS.Records2 {
using System.Text;  

    /// <summary>
    /// Implements a label cell record with formatting runs. 
    /// </summary>
	internal class RichLabelCellRecord : CellRecord {
        internal RichLabelCellRecord(byte[] data) : 
                this(data, 0) {
        }
        
        private System.Text.Encoding encoding = System.Text.Encoding.Default;

        internal RichLabelCellRecord(byte[] data, uint offset) : 
                base(data, offset) {
        }

        /// <summary>
        /// Internal property used to decode the string.
        /// </summary>
        public System.Text.Encoding UseEncoding {
            get {
                return encoding;
            }
            set {
                this.encoding = value;
            }
        }

        /// <summary>
        /// Length of string
        /// </summary>
        public byte Length {
            get {
                return this.ReadByte(6);
            }
        }

        /// <summary>
        /// Text of the label, decoded with UseEncoding.
        /// </summary>
        public string Value {
            get {
                return this.encoding.GetString(this.ReadBytes(8, (this.Length * (this.encoding.IsSingleByte ? 1 : 2))));
            }
        }
        public ushort FormatCount {
            get {
                return this.ReadByte(((6 + (this.Length * (this.encoding.IsSingleByte ? 1 : 2))) 
                                + 2));
            }
        }

        /// <summary>
        /// FormattingRun contains an array of the formatting runs associated with the string.
        /// </summary>
        public Bytescout.XLS.Records.FormattingRun[] FormattingRuns {
            get {
                System.Collections.Generic.List<Bytescout.XLS.Records.FormattingRun> fr = new System.Collections.Generic.List<Bytescout.XLS.Records.FormattingRun>();
                uint offsetFormatting = ((uint)((6 + (this.Length 
                                    * (this.encoding.IsSingleByte ? 1 : 2))) 
                                    + 3));
                for (int i = 0; (i < this.FormatCount); i++) {
                    ushort ich = this.ReadByte(((int)((offsetFormatting + (i * 2)))));
                    ushort ifnt = this.ReadByte(((int)(((offsetFormatting + (i * 2)) + 1))));
                    fr.Add(new Bytescout.XLS.Records.FormattingRun(ich, ifnt));
                }
                return fr.ToArray();
            }
        }
    }
}
