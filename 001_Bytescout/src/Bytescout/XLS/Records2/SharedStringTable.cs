namespace Bytescout.XLS.Records2 {
    using System;
    using System.Collections.Generic;
    using System.Text;

    /// <summary>
    /// Implements the 'SST' Record. This record contains all of the strings stored in a Workbook. The 'SST' Record itself consist of a single record or of a record followed by multiple 'Continue' records.
    /// </summary>
    internal class SharedStringTable : BiffRecord {

        #region Private variables

        private System.Collections.Generic.List<string> strings;
        private uint totalSize;
        private System.Collections.Generic.List<UnicodeString> unicodeStrings;
        private System.Collections.Generic.List<uint> continueOffsets = new System.Collections.Generic.List<uint>();

        #endregion

        internal SharedStringTable(byte[] data, uint offset) : 
                base(data, offset) {
            this.totalSize = base.RecordSize;
            int capacity = ((int)(System.Math.Min(this.Count, this.totalSize)));
            this.strings = new System.Collections.Generic.List<string>(capacity);
            this.unicodeStrings = new System.Collections.Generic.List<UnicodeString>(capacity);
        }

        internal SharedStringTable(byte[] data) : 
                this(data, 0) {
        }

        /// <summary>
        /// (Offset 4, MAX, Must exist) Number of strings in the file (both unique and non-unique).
        /// </summary>
        public uint Count {
            get {
                return this.ReadUInt32(0);
            }
        }

        /// <summary>
        /// (Offset 8, MAX) The number of unique strings in the file. This number should match the number of strings in the SST - if it does not the file may not pass validation so many applications simply ignore this field.
        /// </summary>
        public uint UniqueCount {
            get {
                return this.ReadUInt32(4);
            }
        }

        /// <summary>
        /// Internal: Parses all strings from the 'SST' record including all 'Continue' records. The parsed strings are returned by GetString and GetUnicodeString.
        /// </summary>
        public void ReadStrings() {
            uint position = ((uint)((this.bodyOffset + 8)));
            uint end = ((uint)((this.bodyOffset + this.RecordSize)));
            int continueIndex = 0;
            uint remaining = this.UniqueCount;
            while ((position < end)) {
                UnicodeString str = new UnicodeString(this.buffer, position);
                uint headSize = str.HeadSize;
                uint tailSize = str.TailSize;
                uint charCount = str.CharacterCount;
                uint size = str.Size;
                if (((position + size) 
                            > end)) {
                    if ((continueIndex >= this.continueOffsets.Count)) {
                        return;
                    }
                    uint nextAddress = this.continueOffsets[continueIndex];
                    if ((((long)(nextAddress) + 5) > this.buffer.Length) 
                                || ((long)(size) > (2L * ((long)(this.buffer.Length) - position)))) {
                        return;
                    }
                    byte ucode = System.Buffer.GetByte(this.buffer, ((int)((nextAddress + 4))));
                    byte[] newBytes = new byte[(size * 2)];
                    System.Buffer.BlockCopy(this.buffer, ((int)(position)), newBytes, 0, ((int)((end - position))));
                    if (((str.HasFormatting || str.HasExtString) 
                                && ((position + size 
                                    - tailSize) <= end))) {
                        System.Buffer.BlockCopy(this.buffer, ((int)((nextAddress + 4))), newBytes, ((int)((end - position))), ((int)(((size - end) 
                                        + position))));
                        position = ((uint)((((nextAddress + 4) 
                                        + size) 
                                        + (-end + position))));
                    }
                    else if (((ucode 
                                == 0) 
                                && str.IsMultiByte)) {
                        charCount -= ((end 
                                    - headSize 
                                    - position) 
                                    / 2);
                        string thisStr = System.Text.Encoding.GetEncoding(28591).GetString(this.buffer, ((int)((nextAddress + 5))), ((int)(charCount)));
                        byte[] thisBStr = System.Text.Encoding.Unicode.GetBytes(thisStr);
                        System.Buffer.BlockCopy(thisBStr, 0, newBytes, ((int)((end - position))), thisBStr.Length);
                        System.Buffer.BlockCopy(this.buffer, ((int)((nextAddress + 5 + charCount))), newBytes, ((int)(((end - position) 
                                        + (charCount + charCount)))), ((int)(tailSize)));
                        position = ((uint)((((nextAddress + 5) 
                                        + (charCount + tailSize)))));
                    }
                    else if (((ucode 
                                == 1) 
                                && (str.IsMultiByte == false))) {
                        charCount -= ((end 
                                    - position 
                                    - headSize));
                        // The whole string is kept 16-bit: the 8-bit characters before the break are widened.
                        string thisWStr = System.Text.Encoding.GetEncoding(28591).GetString(this.buffer, ((int)((position + headSize))), ((int)((end - position - headSize)))) 
                                        + System.Text.Encoding.Unicode.GetString(this.buffer, ((int)((nextAddress + 5))), ((int)((charCount 
                                                + charCount))));
                        byte[] thisWBStr = System.Text.Encoding.Unicode.GetBytes(thisWStr);
                        newBytes[2] = ((byte)((newBytes[2] | 1)));
                        System.Buffer.BlockCopy(thisWBStr, 0, newBytes, ((int)(headSize)), thisWBStr.Length);
                        System.Buffer.BlockCopy(this.buffer, ((int)(((nextAddress + 5) 
                                        + (charCount + charCount)))), newBytes, ((int)((headSize + thisWBStr.Length))), ((int)(tailSize)));
                        position = ((uint)((((nextAddress + 5) 
                                        + (charCount + charCount 
                                            + tailSize)))));
                    }
                    else {
                        System.Buffer.BlockCopy(this.buffer, ((int)((nextAddress + 5))), newBytes, ((int)((end - position))), ((int)(((size - end) 
                                        + position))));
                        position = ((uint)((((nextAddress + 5) 
                                        + ((size - end) + position)))));
                    }
                    end = ((uint)((((nextAddress + 4) + System.BitConverter.ToUInt16(this.buffer, ((int)((nextAddress + 2)))))))); // End of the 'Continue' record;
                    continueIndex++;
                    if (((position == end) 
                                && (continueIndex < this.continueOffsets.Count))) {
                        nextAddress = this.continueOffsets[continueIndex];
                        position = ((uint)((nextAddress + 4)));
                        end = ((uint)((position + System.BitConverter.ToUInt16(this.buffer, ((int)((nextAddress + 2)))))));
                        continueIndex++;
                    }
                    str = new UnicodeString(newBytes, 0);
                }
                else {
                    position = ((uint)((position + size)));
                    if ((position == end)) {
                        if ((continueIndex < this.continueOffsets.Count)) {
                            uint nextAddress = this.continueOffsets[continueIndex];
                            position = ((uint)((nextAddress + 4)));
                            end = ((uint)((position + System.BitConverter.ToUInt16(this.buffer, ((int)((nextAddress + 2)))))));
                            continueIndex++;
                        }
                        else {
                            remaining = 1;
                        }
                    }
                }
                this.strings.Add(str.Value);
                this.unicodeStrings.Add(str);
                remaining--;
                if ((remaining == 0)) {
                    return;
                }
            }
        }

        /// <summary>
        /// Internal: Returns a text string stored in the list at a specified index.
        /// </summary>
        public string GetString(uint index) {
            if ((index < this.strings.Count)) {
                return this.strings[((int)(index))];
            }
            return ("NOT FOUND #" + index);
        }

        /// <summary>
        /// Internal: Returns a UnicodeString object stored in the list at a specified index.
        /// </summary>
        public UnicodeString GetUnicodeString(uint index) {
            if ((index < this.strings.Count)) {
                return this.unicodeStrings[((int)(index))];
            }
            return null;
        }

        /// <summary>
        /// Internal method. Adds a 'Continue' record that holds more strings of the Shared String Table.
        /// </summary>
        public void AddContinuation(DataBlockRecord record) {
            this.continueOffsets.Add(((uint)((record.Offset))));
            this.totalSize = ((uint)((this.totalSize + record.Size)));
        }
    }
}
