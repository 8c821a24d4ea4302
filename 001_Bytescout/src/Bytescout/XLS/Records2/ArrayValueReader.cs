/*
 * Turns the cached values of a constant array into text; the values sit in a byte buffer at a
 * given offset. The header holds a one-byte column count and a two-byte row count, and the isV8
 * flag given at construction decides how those are decoded. GetValuesText walks the values row by
 * row after the 3-byte header and reads a type byte for each one. It puts commas between columns
 * and semicolons between rows, so a 2x2 array of numbers yields "1,2;3,4".
 */
using System;
using System.Text;
namespace Bytescout.XLS.Records2
{
    internal class ArrayValueReader
    {
        private bool isV8;
        private byte[] bytes;
        private uint offset;
        public ArrayValueReader(byte[] bytes, uint offset, bool IsV8)
        {
            this.bytes = bytes;
            this.offset = offset;
            isV8 = IsV8;
        }
        /// <summary>
        /// With isV8 the byte stores the count minus one, so 2 gives 3 columns; otherwise it stores
        /// the count directly and 0 stands for 256 columns.
        /// </summary>
        public uint ColumnsNumber
        {
            get
            {
                if (isV8)
                {
                    return (uint)(bytes[offset] + 1);
                }
                uint count = (uint)bytes[offset];
                if (count == 0)
                {
                    count = 256u;
                }
                return count;
            }
        }
        /// <summary>
        /// Reads the ushort right after the column byte; with isV8 it also holds the count minus
        /// one.
        /// </summary>
        public ushort RowsNumber
        {
            get
            {
                if (isV8)
                {
                    return (ushort)(BitConverter.ToUInt16(bytes, (int)offset + 1) + 1);
                }
                return BitConverter.ToUInt16(bytes, (int)offset + 1);
            }
        }
        public string GetValuesText()
        {
            // Values start after the 1-byte column and 2-byte row header; the checked context
            // makes an offset above int.MaxValue throw OverflowException instead of wrapping.
            int position = checked((int)offset + 3);
            StringBuilder builder = new StringBuilder();
            for (int row = 0; row < (int)this.RowsNumber; row++)
            {
                for (int column = 0; (long)column < (long)((ulong)this.ColumnsNumber); column++)
                {
                    ushort length;
                    UnicodeString text;
                    // Only the position of the type byte is tested here, not the data bytes that
                    // follow it.
                    if (position < 0 || position >= bytes.Length)
                    {
                        throw new ArgumentOutOfRangeException("bytes");
                    }
                    byte valueType = bytes[position];
                    switch (valueType)
                    {
                    // Every type except strings takes 9 bytes: the type byte plus 8 data bytes,
                    // even when fewer are read.
                    case 0:
                        position += 9;
                        builder.Append("Empty Value");
                        break;
                    case 1:
                        builder.Append(BitConverter.ToDouble(bytes, position + 1).ToString(System.Globalization.CultureInfo.InvariantCulture));
                        position += 9;
                        break;
                    case 2:
                        // With isV8 the text is a UnicodeString written in double quotes, and its
                        // Size plus the type byte gives the advance. Otherwise a one-byte length
                        // comes before text decoded with Encoding.Default and written without
                        // quotes, and length is raised by 1 to cover the length byte. So 3
                        // characters move position forward by 5.
                        if (isV8)
                        {
                            text = new UnicodeString(bytes, (uint)(position + 1));
                            length = (ushort)text.Size;
                            builder.Append("\"" + text.Value + "\"");
                        }
                        else
                        {
                            length = bytes[position + 1];
                            builder.Append(Encoding.Default.GetString(bytes, position + 2, (int)length));
                            length += 1;
                        }
                        position += length + 1;
                        break;
                    case 4:
                        if (bytes[position + 1] == 0)
                        {
                            builder.Append("FALSE");
                        }
                        else
                        {
                            builder.Append("TRUE");
                        }
                        position += 9;
                        break;
                    // The second byte is an error code mapped to its worksheet error text; codes
                    // not listed give "Unknown Error".
                    case 16:
                        switch (bytes[position + 1])
                        {
                        case 0:
                            builder.Append("#NULL!");
                            break;
                        case 7:
                            builder.Append("#DIV/0!");
                            break;
                        case 15:
                            builder.Append("#VALUE!");
                            break;
                        case 23:
                            builder.Append("#REF!");
                            break;
                        case 29:
                            builder.Append("#NAME?");
                            break;
                        case 36:
                            builder.Append("#NUM!");
                            break;
                        case 42:
                            builder.Append("#N/A");
                            break;
                        default:
                            builder.Append("Unknown Error");
                            break;
                        }
                        position += 9;
                        break;
                    default:
                        builder.Append("Unknown Value");
                        position += 9;
                        break;
                    }
                    // Separators go only between items, never after the last column or the last
                    // row.
                    if (column < (long)((ulong)(this.ColumnsNumber - 1)))
                    {
                        builder.Append(",");
                    }
                }
                if (row < (int)(this.RowsNumber - 1))
                {
                    builder.Append(";");
                }
            }
            return builder.ToString();
        }
    }
}
