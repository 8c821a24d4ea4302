/*
 * Parses a supporting-workbook record and classifies it as one SupBookType from its first two
 * 16-bit body fields, reading the file path and sheet names only for external references. Readers
 * attach the ExternalName records and CRN blocks that follow it through AddExternalName,
 * AddExternalBlock and AddCrnToLastBlock. ToBytes then writes the record, its names and its blocks
 * back out in that order.
 */
namespace Bytescout.XLS.Records2 {
    using System;
    using System.Collections.Generic;

	/// <summary>
	/// Implements the 'SUPBOOK' Record. Used in conjunction with the 'ExternSheet' Record to reference external references.
	/// </summary>
	internal class SupBook : BiffRecord {
		/// <summary>
		/// The values are distinct bits, though the constructors here always assign exactly one
		/// member.
		/// </summary>
		[System.Flags()]
		public enum SupBookType : byte {
			ExtReferences = 1,
			IntReferences = 2,
			AddInFunctions = 4,
			DDE_OLELinks = 8
		}

        /// <summary>
        /// Set once by a constructor; URL, FileURL, SheetsNumber and GetSheetName all branch on it.
        /// </summary>
        private SupBook.SupBookType type;
        private System.Collections.Generic.List<UnicodeString> sheetNames;
        internal SupBook(byte[] data) : 
                this(data, 0) {
        }
        private System.Collections.Generic.List<ExternalName> externalNames = new System.Collections.Generic.List<ExternalName>();
        private System.Collections.Generic.List<ExternalCrnBlock> crnBlocks = new System.Collections.Generic.List<ExternalCrnBlock>();

        internal SupBook(byte[] data, uint offset) : 
                base(data, offset) {
                    // Classification order matters: a zero count wins first, then a count of 1
                    // with marker 14849, then marker 1025 with any count, and anything else is an
                    // external reference.
                    ushort uCount = this.ReadUInt16(0);
                    ushort flag = this.ReadUInt16(2);
                    if ((uCount == 0)) {
                        this.type = SupBook.SupBookType.DDE_OLELinks;
                        return;
                    }
                    if (((uCount == 1) 
                                && (flag == 14849))) {
                        this.type = SupBook.SupBookType.AddInFunctions;
                        return;
                    }
                    if ((flag == 1025)) {
                        this.type = SupBook.SupBookType.IntReferences;
                        return;
                    }
                    this.type = SupBook.SupBookType.ExtReferences;
                    // The type is assigned before URL is used below, because URL returns null for
                    // any other type.
                    this.sheetNames = new System.Collections.Generic.List<UnicodeString>();
                    // Sheet names follow the URL string back to back, and each offset advances by
                    // the previous string's size.
                    uint thisOffset = ((uint)(((this.bodyOffset + 2) 
                                    + this.URL.Size)));
                    for (int i = 0; (i < this.SheetsNumber); i++) {
                        this.sheetNames.Add(new UnicodeString(this.buffer, thisOffset));
                        thisOffset = ((uint)((thisOffset + this.sheetNames[i].Size)));
                    }
        }

        internal SupBook(ushort sheetCount) {
            // Builds a 'SUPBOOK' record for references inside the workbook
            this.buffer = new byte[8];
            System.BitConverter.GetBytes(((ushort)(430))).CopyTo(this.buffer, 0);
            System.BitConverter.GetBytes(((ushort)(4))).CopyTo(this.buffer, 2);
            System.BitConverter.GetBytes(sheetCount).CopyTo(this.buffer, 4);
            System.BitConverter.GetBytes(((ushort)(1025))).CopyTo(this.buffer, 6);
            this.type = SupBook.SupBookType.IntReferences;
        }

        public SupBook.SupBookType SBType {
            get {
                return this.type;
            }
        }

        /// <summary>
        /// Returns the file path of the referenced workbook.
        /// </summary>
        public string FileURL {
            get {
                if (((this.type == SupBook.SupBookType.ExtReferences) 
                            || (this.type == SupBook.SupBookType.DDE_OLELinks))) {
                    // Same bytes as URL, but decoded as a path through FilePathString.
                    FilePathString fileName = new FilePathString(this.buffer, ((uint)((this.bodyOffset + 2))));
                    return fileName.Value;
                }
                return "";
            }
        }

        public UnicodeString URL {
            get {
                if (((this.type == SupBook.SupBookType.ExtReferences) 
                            || (this.type == SupBook.SupBookType.DDE_OLELinks))) {
                    uint thisOffset = ((uint)((this.bodyOffset + 2)));
                    return new UnicodeString(this.buffer, thisOffset);
                }
                return null;
            }
        }

        public ushort SheetsNumber {
            get {
                if (((this.type == SupBook.SupBookType.ExtReferences) 
                            || (this.type == SupBook.SupBookType.IntReferences))) {
                    return this.ReadUInt16(0);
                }
                return 0;
            }
        }
        public string GetSheetName(int index) {
            if ((this.type == SupBook.SupBookType.ExtReferences)) {
                // Only external references fill sheetNames; an index outside 0 to SheetsNumber
                // minus 1 throws from the list.
                return this.sheetNames[index].Value;
            }
            return "";
        }
        public void AddExternalName(ExternalName name) {
            this.externalNames.Add(name);
        }
        public ExternalName GetExternalName(ushort index) {
            // An index past the stored names returns null instead of throwing.
            if ((index < this.externalNames.Count)) {
                return this.externalNames[index];
            }
            return null;
        }
        public void AddExternalBlock(CrnRecord header) {
            this.crnBlocks.Add(new ExternalCrnBlock(header));
        }
        public void AddCrnToLastBlock(ValueRangeRecord crn) {
            // Appends to the most recent block, so AddExternalBlock must have been called first;
            // with no blocks the index -1 throws.
            this.crnBlocks[(this.crnBlocks.Count - 1)].AddCrn(crn);
        }
        public byte[] ToBytes() {
            System.Collections.Generic.List<byte> resultList = new System.Collections.Generic.List<byte>();
            resultList.AddRange(this.GetRecordBytes());
            for (int j = 0; (j < this.externalNames.Count); j++) {
                resultList.AddRange(this.externalNames[j].GetRecordBytes());
            }
            for (int i = 0; (i < this.crnBlocks.Count); i++) {
                resultList.AddRange(this.crnBlocks[i].ToBytes());
            }
            return resultList.ToArray();
        }
    }
}
