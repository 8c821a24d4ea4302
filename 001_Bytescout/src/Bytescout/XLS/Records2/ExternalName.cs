/*
 * Reads an external name record whose layout depends on the owning SupBook's type, which callers
 * assign through SBType after construction. The option word at body offset 0 is cached once.
 * Together with the type, its flag values 16 and 1 decide whether the body holds an OLE storage
 * identifier, a built-in name code, or a name string followed by formula or DDE result bytes.
 */
namespace Bytescout.XLS.Records2 {


    /// <summary>
    /// Implements the 'EXTERNNAME' Record. 
    /// </summary>
    internal class ExternalName : BiffRecord {
        private ushort options;
        /// <summary>
        /// Starts as the enum's zero value, which matches no member. Until SBType is set,
        /// SheetNameIndex, OLEStorageIdentifier, FormulaData and the DDE members return -1, 0, null
        /// or false.
        /// </summary>
        private SupBook.SupBookType supBookType;

        internal ExternalName(byte[] data) : 
                this(data, 0) {
        }

        internal ExternalName(byte[] data, uint offset) : 
                base(data, offset) {
                    this.options = this.ReadUInt16(0);
        }

        public SupBook.SupBookType SBType {
            get {
                return this.supBookType;
            }
            set {
                this.supBookType = value;
            }
        }

        public int SheetNameIndex {
            get {
                if ((this.supBookType == SupBook.SupBookType.ExtReferences)) {
                    return this.ReadUInt16(2);
                }
                return -1;
            }
        }

        public string Name {
            get {
				// With flag 16 set on a DDE/OLE link, the body holds a storage identifier instead
				// of a name, so no name text is returned.
				if (((((this.options & 16) == 16) 
							& (this.supBookType == SupBook.SupBookType.DDE_OLELinks)) 
							== true)) {
					return System.String.Empty;
				}
                if (((this.options & 1) == 1)) {
                    // Flag 1 marks a built-in name: the byte at body offset 8 is cast to
                    // BuiltInNames and its enum text is returned, and a code with no member yields
                    // its number as text.
                    Bytescout.XLS.Constants.BuiltInNames builtIn = ((Bytescout.XLS.Constants.BuiltInNames)(this.ReadByte(8)));
                    return builtIn.ToString();
                }
                // Other names are read from body offset 6 in the short length form that the false
                // flag selects, unlike the 16-bit form StringValueRecord asks for with true.
                UnicodeString str = new UnicodeString(this.buffer, ((uint)((this.bodyOffset + 6))), false);
                return str.Value;
            }
        }

        public uint OLEStorageIdentifier {
            get {
                if (((((this.options & 16) == 16) 
                            & (this.supBookType == SupBook.SupBookType.DDE_OLELinks)) 
                            == true)) {
                    // The identifier occupies the four bytes right after the option word.
                    return this.ReadUInt32(2);
                }
                return 0;
            }
        }

        public byte[] FormulaData {
            get {
                if ((this.supBookType == SupBook.SupBookType.ExtReferences)) {
                    // The bytes after the 6-byte prefix and the name, up to the record end, are
                    // the formula; a 20-byte body with a 7-byte name leaves 7 bytes.
                    uint formulaOffset = 6;
                    UnicodeString str = new UnicodeString(this.buffer, ((uint)((this.bodyOffset + 6))), false);
                    formulaOffset += str.Size;
                    uint size = ((uint)((this.RecordSize - formulaOffset)));
                    if ((size > 0)) {
                        byte[] bData = new byte[size];
                        System.Buffer.BlockCopy(this.buffer, ((int)((this.bodyOffset + formulaOffset))), bData, 0, ((int)(size)));
                        return bData;
                    }
                    return null;
                }
                return null;
            }
        }

        public bool IsDDELastResults {
            get {
                // True only for a DDE/OLE link without flag 16 whose record has bytes left after
                // the name; DDELastResults returns those same bytes.
                if (((((this.options & 16) == 0) 
                            & (this.supBookType == SupBook.SupBookType.DDE_OLELinks)) 
                            == true)) {
                    uint formulaOffset = 6;
                    UnicodeString str = new UnicodeString(this.buffer, ((uint)(this.bodyOffset + 6)), false);
                    formulaOffset += str.Size;
                    uint size = ((uint)((this.RecordSize - formulaOffset)));
                    if ((size > 0)) {
                        return true;
                    }
                    return false;
                }
                return false;
            }
        }

        public byte[] DDELastResults {
            get {
                if ((((this.options & 16) == 0) 
                            & (this.supBookType == SupBook.SupBookType.DDE_OLELinks))) {
                    uint formulaOffset = 6;
                    UnicodeString str = new UnicodeString(this.buffer, ((uint)((this.bodyOffset + 6))), false);
                    formulaOffset += str.Size;
                    uint size = ((uint)((this.RecordSize - formulaOffset)));
                    if ((size > 0)) {
                        byte[] bData = new byte[size];
                        System.Buffer.BlockCopy(this.buffer, ((int)((this.bodyOffset + formulaOffset))), bData, 0, ((int)(size)));
                        return bData;
                    }
                    return null;
                }
                return null;
            }
        }
    }
}
