namespace Bytescout.XLS.Records2 {
    using System;

    /// <summary>
    /// Implements the 'NAME' Record. Describes a defined name and its formula.
    /// </summary>
    internal class NameRecord : BiffRecord {
        private ushort options;

        internal NameRecord(byte[] data) : 
                this(data, 0) {
        }

        internal NameRecord(byte[] data, uint offset) : 
                base(data, offset) {
                    this.options = this.ReadUInt16(0);
        }

        /// <summary>
        /// An unsigned integer that specifies the length of the Name field.
        /// </summary>
        public ushort NameLength {
            get {
                return this.ReadByte(3);
            }
        }

        /// <summary>
        /// An unsigned integer that specifies the number of bytes in the Formula that represents the defined name.
        /// </summary>
        public ushort FormulaSize {
            get {
                return this.ReadUInt16(4);
            }
        }

        /// <summary>
        /// An unsigned integer that specifies the 1-based index to the sheet (2) where the defined name is defined.
        /// </summary>
        public ushort SheetIndex {
            get {
                return this.ReadUInt16(8);
            }
        }

        /// <summary>
        /// An XLUnicodeStringNoCch that specifies the name of the defined name.
        /// </summary>
        public string Name {
            get {
                UnicodeString nameStr = new UnicodeString(this.buffer, ((uint)((this.bodyOffset + 14))), ((ushort)(this.NameLength)));
                return nameStr.Value;
            }
        }

        /// <summary>
        /// An array of unsigned characters that specifies the Formula that represents the defined name, preceded by its 16-bit size.
        /// </summary>
        public byte[] FormulaData {
            get {
                uint formulaOffset = 14;
                UnicodeString nameStr = new UnicodeString(this.buffer, ((uint)((this.bodyOffset + 14))), ((ushort)(this.NameLength)));
                formulaOffset += nameStr.Size;
                if ((this.FormulaSize > 0)) {
                    byte[] fmlaData = new byte[(this.FormulaSize + 2)];
                    System.Buffer.BlockCopy(this.buffer, ((int)((this.bodyOffset + formulaOffset))), fmlaData, 2, ((int)(this.FormulaSize)));
                    System.BitConverter.GetBytes(this.FormulaSize).CopyTo(fmlaData, 0);
                    return fmlaData;
                }
                return null;
            }
        }
    }
}
