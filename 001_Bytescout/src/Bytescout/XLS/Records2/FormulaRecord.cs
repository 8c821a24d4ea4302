namespace Bytescout.XLS.Records2 {
    using System;
    using System.Text;
    using Bytescout.XLS.Constants;

    /// <summary>
    /// Implements the 'FORMULA' Record: the cached result, the option flags and the formula tokens
    /// of a cell.
    /// </summary>
    internal class FormulaRecord : CellRecord {
        private Encoding encoding = Encoding.Default;

        internal FormulaRecord(byte[] data) :
                this(data, 0) {
        }

        internal FormulaRecord(byte[] data, uint offset) :
                base(data, offset) {
        }

        /// <summary>
        /// Internal property used to decode the string.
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
        /// Cached result: a double, a bool, a FORMULAERROR, the text of the 'STRING' record that
        /// follows the formula, or null for an empty string.
        /// </summary>
        public object Value {
            get {
                // Bytes 6-13 hold a double unless the last two are 0xFFFF; then byte 6 is the type.
                if (this.ReadUInt16(12) != 0xFFFF) {
                    return this.ReadDouble(6);
                }
                switch (this.ReadByte(6)) {
                    case 0:
                        return this.FollowingString();
                    case 1:
                        return this.ReadByte(8) != 0;
                    case 2:
                        return (FORMULAERROR)this.ReadByte(8);
                    default:
                        return null;
                }
            }
        }

        /// <summary>
        /// Option flags: 0x01 always calculate, 0x08 part of a shared formula.
        /// </summary>
        public ushort Flags {
            get {
                return this.ReadUInt16(14);
            }
        }

        public bool SharedFormula {
            get {
                return (this.Flags & 0x08) != 0;
            }
        }

        /// <summary>
        /// The formula: its 16-bit token size, the tokens and any extra data.
        /// </summary>
        public byte[] Formula {
            get {
                return this.ReadBytes(20, this.RecordSize - 20);
            }
        }

        /// <summary>
        /// Text of the 'STRING' record that follows the formula, after a 'SHRFMLA', 'ARRAY' or
        /// 'TABLE' record of the same formula; empty when there is none.
        /// </summary>
        private string FollowingString() {
            int next = this.Offset + this.Size;
            while (next + 4 <= this.buffer.Length) {
                BIFFRECORDTYPE id = (BIFFRECORDTYPE)BitConverter.ToUInt16(this.buffer, next);
                if (id == BIFFRECORDTYPE.STRING) {
                    StringValueRecord text = new StringValueRecord(this.buffer, (uint)next);
                    text.UseEncoding = this.encoding;
                    return text.Value;
                }
                if (id != BIFFRECORDTYPE.SHRFMLA && id != BIFFRECORDTYPE.ARRAY && id != BIFFRECORDTYPE.TABLEOP) {
                    break;
                }
                next += 4 + BitConverter.ToUInt16(this.buffer, next + 2);
            }
            return string.Empty;
        }
    }
}
