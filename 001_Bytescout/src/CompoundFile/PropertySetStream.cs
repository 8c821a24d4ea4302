/*
 * Builds and parses the summary-information property set. The constructor from a
 * SummaryInformation turns each property that is set into a typed value padded to 4 bytes, keyed
 * by its id. It then lays out the section behind a fixed header and hands the bytes to SetData.
 * The other constructor opens an existing stream from the file's sectors.
 * GetXLSSummaryInformationStruct decodes that stream's first section back into a
 * SummaryInformation in two passes: the code page first, then every property, decoding the strings
 * with that code page.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Bytescout.MSCompoundFile;

namespace CompoundFile
{
    /// <summary>
    /// The "\x05SummaryInformation" stream: a property set with one section (format id
    /// F29F85E0-4FF9-1068-AB91-08002B27B3D9) whose properties are the document's title, author,
    /// times and counts. It is built from a SummaryInformation to be written, or read from the
    /// sectors of a file.
    /// </summary>
    internal class PropertySetStream : CompoundEntry
    {
        /// <summary>
        /// Written as the format id of the one section, directly after the section count in the
        /// header.
        /// </summary>
        private static readonly Guid SummaryFormatId = new Guid("F29F85E0-4FF9-1068-AB91-08002B27B3D9");

        /// <summary>
        /// Type tags stored in the first 4 bytes of each property value. Writing uses VT_I2, VT_I4,
        /// VT_LPSTR and VT_FILETIME; reading also decodes VT_LPWSTR.
        /// </summary>
        private const uint VT_I2 = 2, VT_I4 = 3, VT_LPSTR = 0x1E, VT_LPWSTR = 0x1F, VT_FILETIME = 0x40;

        /// <summary>
        /// Opens a stream already present in the compound file, from its start sector and the
        /// sector table, for GetXLSSummaryInformationStruct to decode.
        /// </summary>
        public PropertySetStream(Stream CFStream, SectorTable FAT, uint SectorSize, uint StartSector)
            : base(CFStream, FAT, SectorSize, StartSector)
        {
        }

        public PropertySetStream(SummaryInformation info)
        {
            // A workbook that never set a code page writes its strings in Windows-1252.
            ushort codepage = info.Codepage != 0 ? (ushort)info.Codepage : (ushort)1252;
            // The same encoding is used for every 8-bit string written below, and its number is
            // stored as property 1 so that a reader decodes with it.
            Encoding encoding = Encoding.GetEncoding(codepage);

            // SortedList keeps ids ascending, so the id/offset table and the values come out in
            // the same order. Add throws on a duplicate id, but each id here is added at most
            // once.
            SortedList<uint, byte[]> properties = new SortedList<uint, byte[]>();
            properties.Add(1, Value(VT_I2, BitConverter.GetBytes(codepage)));
            // The eight texts take ids 2 to 9 in this order, so Title is 2 and RevisionNumber is
            // 9. A null text is left out; an empty one is still written.
            string[] texts = { info.Title, info.Subject, info.Author, info.Keywords, info.Comments, info.Template, info.LastAuthor, info.RevisionNumber };
            for (uint i = 0; i < texts.Length; i++)
            {
                if (texts[i] != null)
                    properties.Add(i + 2, Text(texts[i], encoding));
            }
            // Times take ids 10 to 13. AddTime leaves out a FILETIME whose two halves are both
            // zero.
            AddTime(properties, 10, info.EditFILETIME);
            AddTime(properties, 11, info.LastPrintedFILETIME);
            AddTime(properties, 12, info.CreateFILETIME);
            AddTime(properties, 13, info.LastSavedFILETIME);
            // Page, word and character counts take ids 14 to 16 and are written only when
            // non-zero. Id 17 is never written.
            int[] counts = { info.PageCount, info.WordCount, info.CharCount };
            for (uint i = 0; i < counts.Length; i++)
            {
                if (counts[i] != 0)
                    properties.Add(i + 14, Value(VT_I4, BitConverter.GetBytes(counts[i])));
            }
            if (info.ApplicationName != null)
                properties.Add(18, Text(info.ApplicationName, encoding));
            if (info.Security != 0)
                properties.Add(19, Value(VT_I4, BitConverter.GetBytes(info.Security)));

            List<byte> section = new List<byte>();
            // Offsets count from the start of the section. The 4-byte size, the 4-byte count and 8
            // bytes per id/offset pair come before the first value. Example: three properties put
            // the first value at 8 + 3 × 8 = 32.
            int offset = 8 + properties.Count * 8;
            foreach (KeyValuePair<uint, byte[]> property in properties)
            {
                section.AddRange(BitConverter.GetBytes(property.Key));
                section.AddRange(BitConverter.GetBytes(offset));
                // Value pads each value to a multiple of 4, so every offset stays 4-byte aligned.
                offset += property.Value.Length;
            }
            foreach (KeyValuePair<uint, byte[]> property in properties)
                section.AddRange(property.Value);
            // The count goes in first, then the size is inserted at index 0 ahead of it.
            // section.Count + 4 includes the size field itself, which is not yet in the list.
            section.InsertRange(0, BitConverter.GetBytes(properties.Count));
            section.InsertRange(0, BitConverter.GetBytes(section.Count + 4));

            // The header is 28 bytes: byte-order mark, a zero word, a 4-byte value, a 16-byte
            // class id of zeros and the section count 1. Then come the format id and the section
            // offset. The offset 48 is 28 + 16 + 4, where the section begins.
            List<byte> stream = new List<byte>();
            stream.AddRange(BitConverter.GetBytes((ushort)0xFFFE));
            stream.AddRange(BitConverter.GetBytes((ushort)0));
            stream.AddRange(BitConverter.GetBytes(0x00020005u));
            stream.AddRange(new byte[16]);
            stream.AddRange(BitConverter.GetBytes(1u));
            stream.AddRange(SummaryFormatId.ToByteArray());
            stream.AddRange(BitConverter.GetBytes(48u));
            stream.AddRange(section);
            SetData(stream.ToArray());
        }

        private static byte[] Value(uint type, byte[] value)
        {
            // Puts the 4-byte type in front and pads the value to a multiple of 4 with zeros.
            // Example: the 2-byte code page gives 4 + (2 + 3) / 4 × 4 = 8 bytes.
            byte[] result = new byte[4 + (value.Length + 3) / 4 * 4];
            BitConverter.GetBytes(type).CopyTo(result, 0);
            value.CopyTo(result, 4);
            return result;
        }

        private static byte[] Text(string text, Encoding encoding)
        {
            // The stored count is in bytes of the chosen encoding and includes the terminating
            // null. Example: "Réga" in Windows-1252 is 5 bytes with the null. That gives count 5,
            // a 9-byte value padded to 12, and 16 bytes with the type.
            byte[] bytes = encoding.GetBytes(text + "\0");
            List<byte> value = new List<byte>(BitConverter.GetBytes(bytes.Length));
            value.AddRange(bytes);
            return Value(VT_LPSTR, value.ToArray());
        }

        private static void AddTime(SortedList<uint, byte[]> properties, uint id, System.Runtime.InteropServices.ComTypes.FILETIME time)
        {
            // A FILETIME of all zeros counts as unset and is not written. Reading leaves a missing
            // time as the zero FILETIME, so both directions agree.
            if (time.dwLowDateTime != 0 || time.dwHighDateTime != 0)
            {
                List<byte> value = new List<byte>(BitConverter.GetBytes(time.dwLowDateTime));
                value.AddRange(BitConverter.GetBytes(time.dwHighDateTime));
                properties.Add(id, Value(VT_FILETIME, value.ToArray()));
            }
        }

        /// <summary>
        /// Reads the properties of the first section. Properties of other types or ids are
        /// skipped.
        /// </summary>
        public SummaryInformation GetXLSSummaryInformationStruct()
        {
            byte[] data = ReadAllData();
            SummaryInformation info = new SummaryInformation();
            // The first section's offset sits at byte 44, right after its format id, where the
            // writer puts 48. The section starts with its size, then the property count at +4,
            // then the id/offset pairs from +8.
            int section = (int)BitConverter.ToUInt32(data, 44);
            int count = (int)BitConverter.ToUInt32(data, section + 4);

            // The code page decides how the 8-bit strings are decoded, so it is looked up first.
            Encoding encoding = Encoding.Default;
            for (int i = 0; i < count; i++)
            {
                // Offsets in the pair table are relative to the section start, not to the stream.
                int offset = section + (int)BitConverter.ToUInt32(data, section + 12 + i * 8);
                // Only id 1 with type VT_I2 sets the code page. Without it, strings are decoded
                // with Encoding.Default.
                if (BitConverter.ToUInt32(data, section + 8 + i * 8) == 1 && BitConverter.ToUInt32(data, offset) == VT_I2)
                {
                    // The code page is read as a signed short and cast back to ushort for the
                    // lookup, so a value above 32767 still selects the right code page.
                    info.Codepage = BitConverter.ToInt16(data, offset + 4);
                    encoding = Encoding.GetEncoding((ushort)info.Codepage);
                }
            }

            for (int i = 0; i < count; i++)
            {
                uint id = BitConverter.ToUInt32(data, section + 8 + i * 8);
                int offset = section + (int)BitConverter.ToUInt32(data, section + 12 + i * 8);
                uint type = BitConverter.ToUInt32(data, offset);
                string text = null;
                // The VT_LPSTR count is in bytes and the VT_LPWSTR count is in characters, hence
                // the doubling. TrimEnd drops the terminating null that both counts include.
                if (type == VT_LPSTR)
                    text = encoding.GetString(data, offset + 8, BitConverter.ToInt32(data, offset + 4)).TrimEnd('\0');
                else if (type == VT_LPWSTR)
                    text = Encoding.Unicode.GetString(data, offset + 8, BitConverter.ToInt32(data, offset + 4) * 2).TrimEnd('\0');
                // For other types, time stays zero and number stays 0. An id whose stored type
                // does not fit its field therefore sets it to null, a zero time or 0.
                System.Runtime.InteropServices.ComTypes.FILETIME time = new System.Runtime.InteropServices.ComTypes.FILETIME();
                if (type == VT_FILETIME)
                {
                    time.dwLowDateTime = BitConverter.ToInt32(data, offset + 4);
                    time.dwHighDateTime = BitConverter.ToInt32(data, offset + 8);
                }
                int number = type == VT_I4 ? BitConverter.ToInt32(data, offset + 4) : 0;

                // Ids without a case are skipped, among them 1, which the first pass already read.
                switch (id)
                {
                    case 2: info.Title = text; break;
                    case 3: info.Subject = text; break;
                    case 4: info.Author = text; break;
                    case 5: info.Keywords = text; break;
                    case 6: info.Comments = text; break;
                    case 7: info.Template = text; break;
                    case 8: info.LastAuthor = text; break;
                    case 9: info.RevisionNumber = text; break;
                    case 10: info.EditFILETIME = time; break;
                    case 11: info.LastPrintedFILETIME = time; break;
                    case 12: info.CreateFILETIME = time; break;
                    case 13: info.LastSavedFILETIME = time; break;
                    case 14: info.PageCount = number; break;
                    case 15: info.WordCount = number; break;
                    case 16: info.CharCount = number; break;
                    case 18: info.ApplicationName = text; break;
                    case 19: info.Security = number; break;
                }
            }
            return info;
        }
    }
}
