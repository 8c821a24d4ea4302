namespace Bytescout.XLS.Records2 {
    using System.Text;


    internal class LabelRecord : CellRecord {
        internal LabelRecord(byte[] data) : 
                this(data, 0) {
        }
        
        private System.Text.Encoding encoding = System.Text.Encoding.Default;

        internal LabelRecord(byte[] data, uint offset) : 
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
    }
}
