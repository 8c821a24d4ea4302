/*
 * Decodes a file path stored in a Unicode string whose first character is a marker. Marker 1 means
 * the rest is an encoded path made of control codes and literal characters, and marker 2 means the
 * rest is plain text. Any other marker means the whole string, marker included, is the path.
 * Characters are one byte or 16 bits wide depending on IsMultiByte.
 */
namespace Bytescout.XLS.Records2 {
    using System;
    using System.Text;

    internal class FilePathString : UnicodeString {

        public FilePathString(byte[] bytes, uint offset) : 
        base(bytes, offset) {
        }

        public FilePathString(byte[] bytes, uint offset, bool Size16b) : 
        base(bytes, offset, Size16b) {
        }

        public FilePathString(byte[] bytes, uint offset, ushort CharCount) : 
        base(bytes, offset, CharCount) {
        }

        /// <summary>
        /// Returns the file path held by the string. An encoded path (first character 1) is decoded into its drive, directory and parent directory parts.
        /// </summary>
        public string Value {
            get {
                System.Text.StringBuilder result = new System.Text.StringBuilder();
                // begin skips the head and the marker character, which is one byte or two wide.
                uint begin = (this.IsMultiByte ? ((uint)((this.offset + this.HeadSize + 2))) : ((uint)((this.offset + this.HeadSize + 1))));
                switch (this.IsMultiByte ? System.BitConverter.ToUInt16(this.buffer, ((int)((this.offset + this.HeadSize)))) : this.buffer[((int)((this.offset + this.HeadSize)))]) {
                    case 1:
                        int r;
                        bool fDrive = false;
                        bool bUNCs = false;
                        // The loop covers only the characters after the marker: ByteCount less the
                        // marker, halved for 16-bit text.
                        for (int i = 0; i < (this.IsMultiByte ? (this.ByteCount - 2) / 2 : this.ByteCount - 1); i++) {
                            r = this.IsMultiByte ? (System.BitConverter.ToUInt16(this.buffer, ((int)((begin + (i * 2)))))) : (this.buffer[begin + i]);
                            string strChr;
                            switch (r) {
                                // Code 1 means the next ordinary character is a drive letter; an
                                // '@' in that place instead emits two backslashes as a UNC prefix.
                                case 1:
                                    fDrive = true;
                                    break;
                                case 2:
                                case 3:
                                    result.Append('\\');
                                    break;
                                case 4:
                                    // Code 4 steps up one directory, so codes 4,'a','.','x' give
                                    // ..\a.x.
                                    result.Append("..\\");
                                    break;
                                case 5:
                                    // Code 5 makes the next ordinary character be dropped instead
                                    // of appended.
                                    bUNCs = true;
                                    break;
                                default:
                                    strChr = this.IsMultiByte ? char.ConvertFromUtf32(r) : Encoding.Default.GetString(new byte[] { ((byte)(r)) });
                                    if (fDrive) {
                                        if ((strChr == "@")) {
                                            result.Append("\\\\");
                                        }
                                        else {
                                            // For example, codes 1,'C','a' produce C:\a.
                                            result.Append((strChr + ":\\"));
                                        }
                                        fDrive = false;
                                    }
                                    else if (bUNCs) {
                                        bUNCs = false;
                                    }
                                    else {
                                        result.Append(strChr);
                                    }
                                    break;
                            }
                        }
                        break;
                    case 2:
                        // Plain-text path: the bytes after the marker are decoded in one call, as
                        // UTF-16 or with the default encoding.
                        result.Append((this.IsMultiByte ? Encoding.Unicode.GetString(this.buffer, ((int)(begin)), ((int)(this.ByteCount)) - 2) 
                                        : Encoding.Default.GetString(this.buffer, ((int)(begin)), ((int)(this.ByteCount)) - 1)));
                        break;
                    default:
                        // Unrecognised marker: the full byte range from the head onward is
                        // decoded, so the first character is kept.
                        result.Append((this.IsMultiByte ? Encoding.Unicode.GetString(this.buffer, ((int)((this.offset + this.HeadSize))), ((int)(this.ByteCount))) 
                                        : Encoding.Default.GetString(this.buffer, ((int)((this.offset + this.HeadSize))), ((int)(this.ByteCount)))));
                        break;
                }
                return result.ToString();   
            }
        }
    }
}
