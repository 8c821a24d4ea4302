/*
 * Wraps one XF record as a 24-byte array: a 4-byte header with the record type and body length 20,
 * then the body. Every property reads and writes its field in place with masks and shifts. The
 * XF_TYPE_PROT constructor builds defaults. The other constructors copy an existing record and
 * change one group of fields, so each variant is a separate instance. Key and UseCount let tables
 * and caches compare records and count references.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Bytescout.XLS.Constants;
using System.Drawing;

namespace Bytescout.XLS
{
	/// <summary>
	/// class for manipulate cell formatting, named styles and so on
	/// </summary>
	public class ExtendedFormat
	{
		/// <summary>
		/// Starts from a zeroed array and writes defaults through the property setters, so each
		/// value lands at the bit position those setters use.
		/// </summary>
		internal ExtendedFormat(XF_TYPE_PROT XFType)
		{
			// Body length of the record; the array adds 4 bytes for the type and length header.
			int size = 20;

            Data = new byte[size + 4];

			Byte[] buf = BitConverter.GetBytes((UInt16)BIFFRECORDTYPE.XF);
			buf.CopyTo(Data, 0);

			buf = BitConverter.GetBytes((UInt16)size);
			buf.CopyTo(Data, 2);

			// Bytes 4–5 hold the font index and bytes 6–7 the number format index, both starting
			// at 0.
			buf = BitConverter.GetBytes((UInt16)0);
			buf.CopyTo(Data, 4);

			buf = BitConverter.GetBytes((UInt16)0);
			buf.CopyTo(Data, 6);

            // Read through the LockedCell, HiddenFormula and StyleXF masks, 0xfff5 sets the locked
            // and style bits with hidden clear, while 0x0001 sets only the locked bit.
            if (XFType == XF_TYPE_PROT.StyleXF)
                buf = BitConverter.GetBytes((UInt16)0xfff5);
            else
                buf = BitConverter.GetBytes((UInt16)0x0001);

			buf.CopyTo(Data, 8);

			this.HorAlignment = AlignmentHorizontal.General;
			this.VertAlignment = AlignmentVertical.Bottom;

			this.LeftBorderStyle = LineStyle.None;
			this.RightBorderStyle = LineStyle.None;
			this.TopBorderStyle = LineStyle.None;
			this.BottomBorderStyle = LineStyle.None;

			this.LeftBorderColor = XLSPallette.Colour(PaletteIndex.CellBorders);
			this.RightBorderColor = XLSPallette.Colour(PaletteIndex.CellBorders);
			this.TopBorderColor = XLSPallette.Colour(PaletteIndex.CellBorders);
			this.BottomBorderColor = XLSPallette.Colour(PaletteIndex.CellBorders);


			FillPattern = PatternStyle.None;
			PatternBackgroundColor = XLSPallette.Colour(PaletteIndex.PatternBackGround);
			PatternForeColor = XLSPallette.Colour(PaletteIndex.CellBorders);

            // No property of this class covers byte 0x0d, so only this line gives it a value.
            Data[0xd] = 0xfc;

        }

		/// <summary>
		/// Keeps the caller's array itself, so writes through either reference affect both. The
		/// properties expect at least 24 bytes.
		/// </summary>
		internal ExtendedFormat(byte[] data)
		{
			this.Data = data;

		}

		/// <summary>
		/// Copies into a new 24-byte array, so changes to the copy leave the source untouched. A
		/// source array longer than 24 bytes makes CopyTo throw.
		/// </summary>
		internal ExtendedFormat(ExtendedFormat format)
		{
			int size = 20;

            Data = new byte[size + 4];

			format.Data.CopyTo(Data, 0);

		}

        /// <summary>
        /// ExtendedFormatTable.GetOrAddIndex uses this to give a copy its own font and number
        /// format indices.
        /// </summary>
        internal ExtendedFormat(ExtendedFormat format, ushort fontRecordIndex, ushort numberFormatIndex)
            : this(format)
        {
            this.FontRecordIndex = fontRecordIndex;
            this.NumberFormatIndex = numberFormatIndex;
        }

		internal ExtendedFormat(ExtendedFormat format, bool locked, bool hiddenFormula)
			: this(format)
		{
			this.LockedCell = locked;
			this.HiddenFormula = hiddenFormula;
		}

		internal ExtendedFormat(ExtendedFormat format, AlignmentHorizontal ha)
			: this(format)
		{
			this.HorAlignment = ha;
		}

		internal ExtendedFormat(ExtendedFormat format, AlignmentVertical va)
			: this(format)
		{
			this.VertAlignment = va;
		}
		internal ExtendedFormat(ExtendedFormat format, bool textWrap, bool shrink, bool merge)
			: this(format)
		{
			this.TextWrap = textWrap;
			this.Shrink = shrink;
			this.Merge = merge;
		}

		internal ExtendedFormat(ExtendedFormat format, byte rotation, byte indent)
			: this(format)
		{
			this.Rotation = rotation;
			this.Indent = indent;
		}

		internal ExtendedFormat(ExtendedFormat format, LineStyle leftBorderStyle, LineStyle rightBorderStyle, 
            LineStyle topBorderStyle, LineStyle bottomBorderStyle)
			: this(format)
		{
			this.LeftBorderStyle = leftBorderStyle;
			this.RightBorderStyle = rightBorderStyle;
			this.TopBorderStyle = topBorderStyle;
			this.BottomBorderStyle = bottomBorderStyle;
		}

		internal ExtendedFormat(ExtendedFormat format, Color leftBorderColor, Color rightBorderColor,
			Color topBorderColor, Color bottomBorderColor)
			: this(format)
		{
			this.LeftBorderColor = leftBorderColor;
			this.RightBorderColor = rightBorderColor;
			this.TopBorderColor = topBorderColor;
			this.BottomBorderColor = bottomBorderColor;
		}

		internal ExtendedFormat(ExtendedFormat format, bool isDiagonalDownLine, bool isDiagonalUpLine, 
            LineStyle diagBorderStyle, Color diagBorderColor)
			: this(format)
		{
			this.IsDiagonalDownLine = isDiagonalDownLine;
			this.IsDiagonalUpLine = isDiagonalUpLine;
			this.DiagonalBorderStyle = diagBorderStyle;
			this.DiagonalBorderColor = diagBorderColor;
		}

		internal ExtendedFormat(ExtendedFormat format, PatternStyle fillPattern)
			: this(format)
		{
			this.FillPattern = fillPattern;

		}

		internal ExtendedFormat(ExtendedFormat format, Color backgroundColor, Color foreColor)
			: this(format)
		{
			this.PatternBackgroundColor = backgroundColor;
			this.PatternForeColor = foreColor;
		}

		internal ExtendedFormat(ExtendedFormat format, ReadingOrder RTL_CtrlLR)
			: this(format)
		{
			this.ReadingOrder = RTL_CtrlLR;
		}

		/// <summary>
		/// Bytes 4–5 are left out of Key, so callers that look formats up append this value to Key
		/// themselves.
		/// </summary>
		internal UInt16 FontRecordIndex
		{
			get
			{
				return BitConverter.ToUInt16(Data, 0x4);
			}
			set
			{
				BitConverter.GetBytes(value).CopyTo(Data, 0x4);
			}
		}

		/// <summary>
		/// Bytes 6–7 are the first bytes in Key, so records that differ only here get different
		/// keys.
		/// </summary>
		internal UInt16 NumberFormatIndex
		{
			get
			{
				return BitConverter.ToUInt16(Data, 0x6);
			}
			set
			{
				BitConverter.GetBytes(value).CopyTo(Data, 0x6);
			}
		}
		/// <summary>
		/// The 16-bit word at 0x8 holds bit 0 locked, bit 1 hidden formula and bit 2 style. Each
		/// setter sets or clears only its own bit and writes the word back.
		/// </summary>
		internal Boolean LockedCell
		{
			get
			{
				return ((BitConverter.ToUInt16(Data, 0x8) & 0x0001) == 0x0001);
			}

			set
			{
                uint var = BitConverter.ToUInt16(Data, 0x8);
				if (value)
					var |= 0x0001;
				else
					var &= 0xfffe;
				BitConverter.GetBytes((UInt16)var).CopyTo(Data, 0x8);
			}
		}

		internal Boolean HiddenFormula
		{
			get
			{
				return ((BitConverter.ToUInt16(Data, 0x8) & 0x0002) == 0x0002);
			}
			set
			{
                uint var = BitConverter.ToUInt16(Data, 0x8);
				if (value)
					var |= 0x0002;
				else
					var &= 0xfffd;
				BitConverter.GetBytes((UInt16)var).CopyTo(Data, 0x8);
			}
		}

		internal Boolean StyleXF
		{
			get
			{
				return ((BitConverter.ToUInt16(Data, 0x8) & 0x0004) == 0x0004);
			}
			set
			{
                uint var = BitConverter.ToUInt16(Data, 0x8);
				if (value)
					var |= 0x0004;
				else
					var &= 0xfffb;
				BitConverter.GetBytes((UInt16)var).CopyTo(Data, 0x8);
			}
		}


		/// <summary>
		/// Byte 0x0a packs horizontal alignment in bits 0–2, wrap in bit 3 and vertical alignment
		/// in bits 4–6. The value is OR-ed in unmasked, so it must be 0–7 or it spills into the
		/// wrap bit.
		/// </summary>
		internal AlignmentHorizontal HorAlignment
		{
			get
			{
				return (AlignmentHorizontal)(byte)(Data[0xa] & 0x7);
			}
			set
			{
                int tmp = Data[0xa] & 0xf8;
                Data[0xa] = (byte)(tmp | (byte)value);
			}
		}

		/// <summary>
		/// Stored and returned unshifted, so AlignmentVertical values must already sit in bits 4–6,
		/// as multiples of 0x10 up to 0x70.
		/// </summary>
		internal AlignmentVertical VertAlignment
		{
			get
			{
				return (AlignmentVertical)(byte)(Data[0xa] & 0x70); ;
			}
			set
			{
                int tmp = Data[0xa] & 0x8f;
				Data[0xa] = (byte)(tmp| (byte)value);
			}
		}

		internal Boolean TextWrap
		{
			get
			{
				return (Data[0xa] & 0x8) == 0x8;
			}

			set
			{
				if (value)
					Data[0xa] = (byte)(Data[0xa] | 0x8);
				else
					Data[0xa] = (byte)(Data[0xa] & 0xf7);
			}

		}

		/// <summary>
		/// The whole of byte 0x0b is the rotation value.
		/// </summary>
		internal Byte Rotation
		{
			get
			{
				return Data[0xb];
			}
			set
			{
				Data[0xb] = value;
			}
		}

		/// <summary>
		/// Byte 0x0c holds indent in bits 0–3, shrink in bit 4, merge in bit 5 and reading order in
		/// bits 6–7. The indent is OR-ed in unmasked, so a value above 15 overwrites the shrink or
		/// merge bits.
		/// </summary>
		internal Byte Indent
		{
			get
			{
				return (byte)(Data[0xc] & 0xf);
			}
			set
			{
				Data[0xc] = (byte)((Data[0xc] & 0xf0) | value);
			}
		}

		internal Boolean Shrink
		{
			get
			{
				return (Data[0xc] & 0x10) == 0x10;
			}
			set
			{
				if (value)
					Data[0xc] = (byte)(Data[0xc] | 0x10);
				else
					Data[0xc] = (byte)(Data[0xc] & 0xef);
			}
		}

		internal Boolean Merge
		{
			get
			{
				return (Data[0xc] & 0x20) == 0x20;
			}
			set
			{
				if (value)
					Data[0xc] = (byte)(Data[0xc] | 0x20);
				else
					Data[0xc] = (byte)(Data[0xc] & 0xdf);
			}
		}

		/// <summary>
		/// As with vertical alignment, the value is kept in place, so it must be 0x00, 0x40, 0x80
		/// or 0xc0.
		/// </summary>
		internal ReadingOrder ReadingOrder
		{
			get
			{
				return (ReadingOrder)(byte)(Data[0xc] & 0xc0);
			}
			set
			{
				Data[0xc] = (byte)((Data[0xc] & 0x3f) | (byte)value);
			}
		}

		/// <summary>
		/// The 32-bit word at 0x0e holds four 4-bit border styles, from left in bits 0–3 to bottom
		/// in bits 12–15, then the left and right border colours. Example: setting RightBorderStyle
		/// to 2 clears bits 4–7 and ORs in 0x20.
		/// </summary>
		internal LineStyle LeftBorderStyle
		{
			get
			{
				return (LineStyle)(byte)(BitConverter.ToUInt32(Data, 0xe) & 0x0000000f);
			}
			set
			{
				UInt32 var = BitConverter.ToUInt32(Data, 0xe);
				var = (var & 0xfffffff0) | (byte)value;
				BitConverter.GetBytes(var).CopyTo(Data, 0xe);
			}
		}

		internal LineStyle RightBorderStyle
		{
			get
			{
				return (LineStyle)(byte)((BitConverter.ToUInt32(Data, 0xe) & 0x000000f0) >> 4);
			}
			set
			{
				UInt32 var = BitConverter.ToUInt32(Data, 0xe);
				var = (var & 0xffffff0f) | (((UInt32)(byte)value) << 4);
				BitConverter.GetBytes(var).CopyTo(Data, 0xe);
			}
		}

		internal LineStyle TopBorderStyle
		{
			get
			{
				return (LineStyle)(byte)((BitConverter.ToUInt32(Data, 0xe) & 0x00000f00) >> 8);
			}
			set
			{
				UInt32 var = BitConverter.ToUInt32(Data, 0xe);
				var = (var & 0xfffff0ff) | (((UInt32)(byte)value) << 8);
				BitConverter.GetBytes(var).CopyTo(Data, 0xe);
			}
		}

		internal LineStyle BottomBorderStyle
		{
			get
			{
				return (LineStyle)(byte)((BitConverter.ToUInt32(Data, 0xe) & 0x0000f000) >> 12);
			}
			set
			{
				UInt32 var = BitConverter.ToUInt32(Data, 0xe);
				var = (var & 0xffff0fff) | (((UInt32)(byte)value) << 12);
				BitConverter.GetBytes(var).CopyTo(Data, 0xe);
			}
		}

		/// <summary>
		/// Bytes 0x10–0x11 are also the top two bytes of the word at 0x0e. On a little-endian host,
		/// bits 14 and 15 here are bits 30 and 31 there, just above the right border colour.
		/// </summary>
		internal Boolean IsDiagonalDownLine
		{
			get
			{
				return (BitConverter.ToUInt16(Data, 0x10) & 0x4000) == 0x4000;
			}

			set
			{
                uint var = BitConverter.ToUInt16(Data, 0x10);
				if (value)
					var |= 0x4000;
				else
					var &= 0xbfff;
				BitConverter.GetBytes((UInt16)var).CopyTo(Data, 0x10);
			}
		}

		internal Boolean IsDiagonalUpLine
		{
			get
			{
				return (BitConverter.ToUInt16(Data, 0x10) & 0x8000) == 0x8000;
			}
			set
			{
                uint var = BitConverter.ToUInt16(Data, 0x10);
				if (value)
					var |= 0x8000;
				else
					var &= 0x7fff;
				BitConverter.GetBytes((UInt16)var).CopyTo(Data, 0x10);
			}
		}

		/// <summary>
		/// Colours are stored as 7-bit palette indices from XLSPallette.Index and turned back with
		/// XLSPallette.Colour. Left uses bits 16–22 and right uses bits 23–29 of the word at 0x0e.
		/// The index is shifted without masking, so a value above 0x7f would overwrite the
		/// neighbouring field.
		/// </summary>
		internal Color LeftBorderColor
		{
			get
			{
				return XLSPallette.Colour((UInt16)((BitConverter.ToUInt32(Data, 0xe) & 0x7f0000) >> 16));
			}
			set
			{
				UInt32 var = BitConverter.ToUInt32(Data, 0xe);
				var = (var & 0xff80ffff) | (((UInt32)(uint)XLSPallette.Index(value)) << 16);
				BitConverter.GetBytes(var).CopyTo(Data, 0xe);
			}
		}

		internal Color RightBorderColor
		{
			get
			{
				return XLSPallette.Colour((UInt16)((BitConverter.ToUInt32(Data, 0xe) & 0x3f800000) >> 23));
			}
			set
			{
				UInt32 var = BitConverter.ToUInt32(Data, 0xe);
				var = (var & 0xc07fffff) | (((UInt32)(uint)XLSPallette.Index(value)) << 23);
				BitConverter.GetBytes(var).CopyTo(Data, 0xe);
			}
		}

		/// <summary>
		/// The word at 0x12 packs top colour in bits 0–6, bottom 7–13, diagonal colour 14–20,
		/// diagonal style 21–24 and fill pattern 26–31.
		/// </summary>
		internal Color TopBorderColor
		{
			get
			{
				return XLSPallette.Colour((UInt16)(BitConverter.ToUInt32(Data, 0x12) & 0x7f));
			}
			set
			{
				UInt32 var = BitConverter.ToUInt32(Data, 0x12);
				var = (var & 0xffffff80) | XLSPallette.Index(value);
				BitConverter.GetBytes(var).CopyTo(Data, 0x12);
			}
		}

		internal Color BottomBorderColor
		{
			get
			{
				return XLSPallette.Colour((UInt16)((BitConverter.ToUInt32(Data, 0x12) & 0x3f80) >> 7));
			}
			set
			{
				UInt32 var = BitConverter.ToUInt32(Data, 0x12);
				var = (var & 0xffffc07f) | (((UInt32)(uint)XLSPallette.Index(value)) << 7);
				BitConverter.GetBytes(var).CopyTo(Data, 0x12);
			}
		}

		internal Color DiagonalBorderColor
		{
			get
			{
				return XLSPallette.Colour((UInt16)((BitConverter.ToUInt32(Data, 0x12) & 0x1fc000) >> 14));
			}
			set
			{
				UInt32 var = BitConverter.ToUInt32(Data, 0x12);
				var = (var & 0xffe03fff) | (((UInt32)(uint)XLSPallette.Index(value)) << 14);
				BitConverter.GetBytes(var).CopyTo(Data, 0x12);
			}
		}

		internal LineStyle DiagonalBorderStyle
		{
			get
			{
				return (LineStyle)(byte)((BitConverter.ToUInt32(Data, 0x12) & 0x01e00000) >> 21);
			}
			set
			{
				UInt32 var = BitConverter.ToUInt32(Data, 0x12);
				var = (var & 0xfe1fffff) | (((UInt32)(byte)value) << 21);
				BitConverter.GetBytes(var).CopyTo(Data, 0x12);
			}
		}

		/// <summary>
		/// Occupies bits 26–31 of the word at 0x12, so pattern values up to 63 fit.
		/// </summary>
		internal PatternStyle FillPattern
		{
			get
			{
				return (PatternStyle)(byte)((BitConverter.ToUInt32(Data, 0x12) & 0xfc000000) >> 26);
			}
			set
			{
				UInt32 var = BitConverter.ToUInt32(Data, 0x12);
				var = (var & 0x03ffffff) | (((UInt32)(byte)value) << 26);
				BitConverter.GetBytes(var).CopyTo(Data, 0x12);
			}
		}

		/// <summary>
		/// The last 16-bit word, at 0x16, holds the foreground palette index in bits 0–6 and the
		/// background index in bits 7–13.
		/// </summary>
		internal Color PatternForeColor
		{
			get
			{
				return XLSPallette.Colour((byte)(BitConverter.ToUInt16(Data, 0x16) & 0x007f));
			}
			set
			{
                           UInt16 var = BitConverter.ToUInt16(Data, 0x16);
				var = (UInt16)((var & 0xff80) |  XLSPallette.Index(value));
				BitConverter.GetBytes(var).CopyTo(Data, 0x16);
			}
		}

		internal Color PatternBackgroundColor
		{
			get
			{
				return XLSPallette.Colour((byte)((BitConverter.ToUInt16(Data, 0x16) & 0x3f80) >> 7));
			}
			set
			{
				UInt16 var = BitConverter.ToUInt16(Data, 0x16);
				var = (UInt16)((var & 0xc07f) | ((UInt32)XLSPallette.Index(value) << 7));
				BitConverter.GetBytes(var).CopyTo(Data, 0x16);
			}
		}
               
        /// <summary>
        /// Joins the decimal text of each byte from 6 to the end, from the number format index
        /// through the pattern colours. Records equal apart from header and font index therefore
        /// get equal keys. Example: leading bytes 0, 0, 1 start the key as "001".
        /// </summary>
        internal string Key
        {
            get
            {
                StringBuilder __cellFormatKey = new StringBuilder();
                for (int i = 6; i < Data.Length; i++)
                {
                    __cellFormatKey.Append(Data[i]);                    
                }
                return __cellFormatKey.ToString();
            }
        }

		/// <summary>
		/// Returns the live array, not a copy, so writes to it change this record.
		/// </summary>
		internal byte[] GetData()
		{
			return Data;
		}

		internal byte[] Data;
        /// <summary>
        /// FormatCache.RemoveUnused resets and fills this counter, and drops any entry still at 0
        /// after counting.
        /// </summary>
        internal int UseCount;
	}
}
