namespace Bytescout.XLS.Records2 {
    using System.Text;

    /// <summary>
    /// Implements a record that holds a single unicode string with a 16-bit length.
    /// </summary>
    internal class StringValueRecord : BiffRecord {
        internal StringValueRecord(byte[] data) : 
                this(data, 0) {
        }
        private System.Text.Encoding encoding = System.Text.Encoding.Default;

        internal StringValueRecord(byte[] data, uint offset) : 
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
        public ushort Length {
            get {
                return this.ReadUInt16(0);
            }
        }
        /// <summary>
        /// Internal method.
        /// </summary>
        public string Value {
            get {
                UnicodeString str = new UnicodeString(this.buffer, ((uint)((this.bodyOffset))), true);
                return str.Value;
            }
        }
    }
}
