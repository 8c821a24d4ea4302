namespace Bytescout.XLS.Records2 {
    using System;
    using System.Text;

    /// <summary>
    /// A BIFF8 unicode string read from a buffer: character count (16-bit, 8-bit or given by the
    /// caller), option flags, optional formatting-run count and extended-string size, the
    /// characters (compressed to one byte each or 16-bit), then the formatting runs and the
    /// extended string.
    /// </summary>
    internal class UnicodeString {

        /// <summary>Buffer holding the string.</summary>
        protected byte[] buffer;

        /// <summary>Offset of the string's first byte in the buffer.</summary>
        protected uint offset;

        private uint characterCount;
        private byte options;
        private uint countSize;
        private string value;

        /// <summary>
        /// A string with a 16-bit character count.
        /// </summary>
        public UnicodeString(byte[] bytes, uint offset) :
            this(bytes, offset, true) {
        }

        /// <summary>
        /// A string with a 16-bit (Size16b) or 8-bit character count.
        /// </summary>
        public UnicodeString(byte[] bytes, uint offset, bool Size16b) {
            this.buffer = bytes;
            this.offset = offset;
            if (Size16b) {
                this.characterCount = BitConverter.ToUInt16(bytes, (int)offset);
                this.countSize = 2;
            }
            else {
                this.characterCount = bytes[offset];
                this.countSize = 1;
            }
            this.options = bytes[offset + this.countSize];
        }

        /// <summary>
        /// A string without a character count field: the count is given.
        /// </summary>
        public UnicodeString(byte[] bytes, uint offset, ushort CharCount) {
            this.buffer = bytes;
            this.offset = offset;
            this.characterCount = CharCount;
            this.countSize = 0;
            this.options = bytes[offset];
        }

        /// <summary>True when the characters are stored 16-bit.</summary>
        public bool IsMultiByte {
            get { return (this.options & 0x01) != 0; }
        }

        /// <summary>True when an extended string (phonetic data) follows the formatting runs.</summary>
        public bool HasExtString {
            get { return (this.options & 0x04) != 0; }
        }

        /// <summary>True when formatting runs follow the characters.</summary>
        public bool HasFormatting {
            get { return (this.options & 0x08) != 0; }
        }

        public uint CharacterCount {
            get { return this.characterCount; }
        }

        /// <summary>Number of formatting runs.</summary>
        private ushort FormatCount {
            get { return this.HasFormatting ? BitConverter.ToUInt16(this.buffer, (int)(this.offset + this.countSize + 1)) : (ushort)0; }
        }

        /// <summary>Size in bytes of the extended string.</summary>
        private uint ExtStringSize {
            get {
                if (!this.HasExtString) {
                    return 0;
                }
                return BitConverter.ToUInt32(this.buffer, (int)(this.offset + this.countSize + 1 + (this.HasFormatting ? 2 : 0)));
            }
        }

        /// <summary>Bytes before the characters: count, options, run count and extended size.</summary>
        public uint HeadSize {
            get { return this.countSize + 1 + (this.HasFormatting ? 2u : 0u) + (this.HasExtString ? 4u : 0u); }
        }

        /// <summary>Bytes taken by the characters.</summary>
        public uint ByteCount {
            get { return this.IsMultiByte ? this.characterCount * 2 : this.characterCount; }
        }

        /// <summary>Bytes after the characters: formatting runs and extended string.</summary>
        public uint TailSize {
            get { return (uint)(this.FormatCount * 4) + this.ExtStringSize; }
        }

        /// <summary>Whole size of the string in bytes.</summary>
        public uint Size {
            get { return this.HeadSize + this.ByteCount + this.TailSize; }
        }

        public string Value {
            get {
                if (this.value == null) {
                    int start = (int)(this.offset + this.HeadSize);
                    // Compressed characters are the low bytes of UTF-16 code units.
                    this.value = this.IsMultiByte
                        ? Encoding.Unicode.GetString(this.buffer, start, (int)this.ByteCount)
                        : Encoding.GetEncoding(28591).GetString(this.buffer, start, (int)this.ByteCount);
                }
                return this.value;
            }
        }

        /// <summary>
        /// Formatting runs: first character and font index of each run.
        /// </summary>
        public Bytescout.XLS.Records.FormattingRun[] FormattingRuns {
            get {
                Bytescout.XLS.Records.FormattingRun[] runs = new Bytescout.XLS.Records.FormattingRun[this.FormatCount];
                int position = (int)(this.offset + this.HeadSize + this.ByteCount);
                for (int i = 0; i < runs.Length; i++) {
                    runs[i] = new Bytescout.XLS.Records.FormattingRun(
                        BitConverter.ToUInt16(this.buffer, position + i * 4),
                        BitConverter.ToUInt16(this.buffer, position + i * 4 + 2));
                }
                return runs;
            }
        }
    }
}
