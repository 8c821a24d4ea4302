using System;
using System.Collections.Generic;
using System.Text;

namespace Bytescout.XLS
{
    /// <summary>
    /// BifFFont object of biff-file model
    /// </summary>
    public class BiffFont
    {
        #region class fields
        /// <summary>
        /// All information about font
        /// </summary>
        internal byte[] fontData;
        private string fontName;
        private System.Drawing.Color fontColor;
        /// <summary>
        /// usage counter used when unused fonts are removed
        /// </summary>
        internal int usageMark;
        #endregion

        /// <summary>
        /// Wraps a font record read from a file. The colour index is at offset 8, the name length
        /// at 18, the encoding flag at 19, and the name starts at 20. A Unicode name takes two
        /// bytes per character.
        /// </summary>
        internal BiffFont(byte[] fontBuffer)
        {
            this.fontData = fontBuffer;

            //find color for font
            this.fontColor = Constants.XLSPallette.Colour(
                BitConverter.ToUInt16(this.fontData, 8));

            //find name of the font
            ushort ansiNameLen = fontBuffer[18];
            int index = 20; //const from format of record Font
            if ((fontBuffer[19] & 0x1) == 0) //not Unicode
            {
                this.fontName =
                    Encoding.Default.GetString(fontBuffer, index, ansiNameLen);
            }
            else//Unicode
            {
                this.fontName =
                    Encoding.Unicode.GetString(fontBuffer, index, ansiNameLen * 2);
            }
        }
        /// <summary>
        /// Builds a default record: Arial, height 0xC8 in twentieths of a point (0xC8 = 200, so 10
        /// pt), weight 0x190 (400, so not bold), and no flags. The buffer is 20 bytes plus the name
        /// length. Serialize encodes the name separately.
        /// </summary>
        internal BiffFont()
        {
            this.fontName = "Arial";
            this.fontData = new byte[20 + this.fontName.Length];
            BitConverter.GetBytes((ushort)0x0031).CopyTo(this.fontData, 0);//record code
            BitConverter.GetBytes(
                (ushort)(16 + this.fontName.Length)).CopyTo(this.fontData, 2);//record length
            BitConverter.GetBytes((ushort)0xc8).CopyTo(this.fontData, 4);//font height
            BitConverter.GetBytes((ushort)0x0).CopyTo(this.fontData, 6);//option flags
            this.fontColor = System.Drawing.SystemColors.WindowText;
            BitConverter.GetBytes((ushort)0x0190).CopyTo(this.fontData, 10);//font weight
            BitConverter.GetBytes((ushort)0x0).CopyTo(this.fontData, 12);//subscript/superscript option
            this.fontData[14] = 0;//underline style
            this.fontData[15] = 0;//font family item
            this.fontData[16] = 0;//character set
            this.fontData[17] = 0;//(not used/reserved)
        }
        /// <summary>
        /// Constructs BiffFont.
        /// </summary>
        /// <param name="FontName">Font Name</param>
        /// <param name="Size">Font size</param>
        public BiffFont(string FontName, float Size)
            //default values to next line
            : this()
        {
            this.fontName = FontName;
            this.Height = Size;
        }
        /// <summary>
        /// Constructs BiffFont.
        /// </summary>
        /// <param name="FontName">Font Name</param>
        /// <param name="Size">Font size</param>
        /// <param name="Style">Font Style</param>
        /// <param name="color">Font color</param>
        /// <param name="Escapement">Font ESCAPEMENT</param>
        /// <param name="Underline">Type of underlining</param>
        /// <param name="CharSet">GDI character set </param>
        public BiffFont(string FontName, float Size, System.Drawing.FontStyle Style,
                     System.Drawing.Color color, Constants.FontEscapementType Escapement, Constants.FontUnderlineStyle Underline, byte CharSet)
            //default values to next line
            : this()
        {
            this.fontName = FontName;
            this.Height = Size;
            this.Style = FontStyle(FontName, Style);
            this.fontColor = color;
            this.Escapement = Escapement;
            this.Underline = Underline;
            this.CharacterSet = CharSet;
        }
        internal BiffFont(System.Drawing.Font Font)
            //default values to next line
            : this()
        {
            this.Font = Font;
        }

        /// <summary>
        /// Copies only the 18 header bytes. The name length bytes and name are not copied;
        /// Serialize rebuilds the name part from fontName.
        /// </summary>
        internal BiffFont(BiffFont a)
        {
            fontName = a.fontName;
            fontColor = a.fontColor;
            fontData = new byte[20 + fontName.Length];
            System.Array.Copy(a.fontData, 0, fontData, 0, 18);
        }
        internal BiffFont(BiffFont a, string FontName)
            : this(a)
        {
            fontName = FontName;
        }
        internal BiffFont(BiffFont a, float Size)
            : this(a)
        {
            Height = Size;
        }
        internal BiffFont(BiffFont a, System.Drawing.Color color)
            : this(a)
        {
            fontColor = color;
        }
        internal BiffFont(BiffFont a, System.Drawing.FontStyle Style)
            : this(a)
        {
            this.Style = Style;
        }
        internal BiffFont(BiffFont a, Constants.FontEscapementType Escapement)
            : this(a)
        {
            this.Escapement = Escapement;
        }
        internal BiffFont(BiffFont a, Constants.FontUnderlineStyle Underline)
            : this(a)
        {
            this.Underline = Underline;
        }
        internal BiffFont(System.Drawing.Font Font, BiffFont a)
            : this(a)
        {
            this.Font = Font;
        }
        #region class properties
        /// <summary>
        /// Get or set .Net Font
        /// </summary>
        public System.Drawing.Font Font
        {
            get
            {
                return new System.Drawing.Font(this.fontName, this.Height, FontStyle(this.fontName, this.Style), System.Drawing.GraphicsUnit.Point, this.CharacterSet, false);
            }
            set
            {
                this.fontName = value.Name;
                this.Height = value.Size;
                this.Style = value.Style;
                this.CharacterSet = value.GdiCharSet;
            }
        }
        /// <summary>
        /// Get BIFF record with font description
        /// </summary>
        internal byte[] Serialize()
        {
            //refresh color of the font
            BitConverter.GetBytes((ushort)Constants.XLSPallette.Index(this.fontColor)).CopyTo(this.fontData, 8);
            byte[] data = new byte[18];
            Array.Copy(this.fontData, data, 18);

            #region find and fill font name
            //create data of a name: 'length' + 'setting unicode' + 'string'
            byte[] name = Bytescout.XLS.Records2.CellValueEncoder.EncodeString(this.FontName);
            // Record length = 14 header bytes after the 4-byte record header, plus the encoded
            // name.
            BitConverter.GetBytes((ushort)(name.Length + 14)).CopyTo(data, 2);//record length
            #endregion

            System.Collections.Generic.List<byte> newdata = new System.Collections.Generic.List<byte>();
            newdata.AddRange(data);
            newdata.AddRange(name);

            return newdata.ToArray();
        }
        /// <summary>
        /// Get or set height of the font in 1/72 or 0.353mm
        /// </summary>
        public float Height
        {
            get
            {
                return BitConverter.ToUInt16(this.fontData, 4) / 20F;
            }
            set
            {
                // Points are stored as twentieths: 11.5 pt becomes 230. Values above 3276.75 pt
                // overflow the ushort.
                BitConverter.GetBytes((ushort)(value * 20)).CopyTo(this.fontData, 4);
            }
        }
        /// <summary>
        /// Get or set a collection of bit flags.
        /// </summary>
        public ushort OptionFlags
        {
            get
            {
                return BitConverter.ToUInt16(fontData, 6);
            }
            set
            {
                BitConverter.GetBytes(value).CopyTo(fontData, 6);
            }
        }
        /// <summary>
        /// Get or set font is italic or not
        /// </summary>
        public bool Italic
        {
            get
            {
                return ((BitConverter.ToUInt16(fontData, 6) & (0x2)) == 2);
            }
            set
            {
                uint flag = BitConverter.ToUInt16(fontData, 6);
                if (value)
                    flag |= 0x2;
                else
                    flag &= 0xFFFD;
                BitConverter.GetBytes((ushort)flag).CopyTo(fontData, 6);
            }
        }
        /// <summary>
        /// Check is font with line across types or not
        /// </summary>
        public bool StruckOut
        {
            get
            {
                return ((BitConverter.ToUInt16(fontData, 6) & (0x8)) == 8);
            }
            set
            {
                uint flag = BitConverter.ToUInt16(fontData, 6);
                if (value)
                    flag |= 0x8;
                else
                    flag &= 0xFFF7;
                BitConverter.GetBytes((ushort)flag).CopyTo(fontData, 6);
            }
        }
        /// <summary>
        /// Get or set font color
        /// </summary>
        public System.Drawing.Color FontColor
        {
            get
            {
                return fontColor;
            }
            set
            {
                fontColor = value;
            }
        }
        /// <summary>
        /// Get or set color index
        /// </summary>
        internal ushort ColorIndex
        {
            get
            {
                return BitConverter.ToUInt16(fontData, 8);
            }
            set
            {
                BitConverter.GetBytes(value).CopyTo(fontData, 8);
            }
        }
        /// <summary>
        /// Get or set a number value representing the weight (boldness) of the text in range [0..1000]. Note: a value of 0 specifies a default boldness for the typeface, 
        /// as defined by the Excel application. A value of 1 specifies the lightest weight supported, a value of 1000 specifies the heaviest. The font bold attribute and 
        /// this attribute are linked. Values 1 through 550 will display the text as light (non-bold); values 551 through 1000 will display the text as bold.
        /// </summary>
        internal ushort FontWeight
        {
            get
            {
                return BitConverter.ToUInt16(fontData, 10);
            }
            set
            {
                BitConverter.GetBytes(value).CopyTo(fontData, 10);
            }
        }
        /// <summary>
        /// Get or set font is bold or not
        /// </summary>
        public bool Bold
        {
            get
            {
                ushort weight = BitConverter.ToUInt16(fontData, 10);
                return (weight >= 700);
            }
            // Setting true writes 700 and false writes 400. Any other weight read from a file
            // reads as bold only when it is 700 or more.
            set
            {
                if (value)
                    BitConverter.GetBytes((UInt16)700).CopyTo(fontData, 10);
                else
                    BitConverter.GetBytes((UInt16)400).CopyTo(fontData, 10);
            }
        }
        /// <summary>
        /// Get or set font script style
        /// </summary>
        public Constants.FontEscapementType Escapement
        {
            get
            {
                return (Constants.FontEscapementType)(
                    BitConverter.ToUInt16(fontData, 12) & 0x3);
            }
            set
            {
                BitConverter.GetBytes((ushort)value).CopyTo(fontData, 12);
            }
        }
        /// <summary>
        /// Get or set underlining type of the font
        /// </summary>
        public Constants.FontUnderlineStyle Underline
        {
            get
            {
                switch (fontData[14])
                {
                    case 0x01:
                        return Constants.FontUnderlineStyle.Single;
                    case 0x02:
                        return Constants.FontUnderlineStyle.Double;
                    case 0x21:
                        return Constants.FontUnderlineStyle.SingleAccounting;
                    case 0x22:
                        return Constants.FontUnderlineStyle.DoubleAccounting;
                    default:
                        return Constants.FontUnderlineStyle.None;
                }
            }
            set
            {
                Constants.FontUnderlineStyle Underline = value;
                switch (Underline)
                {
                    case Constants.FontUnderlineStyle.Single:
                        fontData[14] = 0x01;
                        break;
                    case Constants.FontUnderlineStyle.Double:
                        fontData[14] = 0x02;
                        break;
                    case Constants.FontUnderlineStyle.SingleAccounting:
                        fontData[14] = 0x21;
                        break;
                    case Constants.FontUnderlineStyle.DoubleAccounting:
                        fontData[14] = 0x22;
                        break;
                    default:
                        fontData[14] = 0;
                        break;
                }
            }
        }

        internal byte FontFamily
        {
            get
            {
                return this.fontData[15];
            }
            set
            {
                this.fontData[15] = value;
            }
        }

        /// <summary>
        /// [Not in the XLS specification] Get or set GDI character set
        /// </summary>
        public byte CharacterSet
        {
            get
            {
                return this.fontData[16];
            }
            set
            {
                this.fontData[16] = value;
            }
        }

        /// <summary>
        /// Get or set font name
        /// </summary>
        public string FontName
        {
            get
            {
                return this.fontName;
            }
            set
            {
                this.fontName = value;
            }
        }

        /// <summary>
        /// Get or set font style flags
        /// </summary>
        public System.Drawing.FontStyle Style
        {
            // Starts from Bold rather than OR-ing onto Regular. Underline is not part of this
            // value.
            get
            {
                System.Drawing.FontStyle fs = System.Drawing.FontStyle.Regular;
                if (this.Bold)
                    fs = System.Drawing.FontStyle.Bold;
                if (this.Italic)
                    fs |= System.Drawing.FontStyle.Italic;
                if (this.StruckOut)
                    fs |= System.Drawing.FontStyle.Strikeout;
                return fs;
            }
            // Sets bold, italic and strikeout to match the value; the weight is rewritten only
            // when boldness changes.
            set
            {
                bool bold = (value & System.Drawing.FontStyle.Bold) == System.Drawing.FontStyle.Bold;
                if (bold != this.Bold)
                    this.Bold = bold;
                this.Italic = (value & System.Drawing.FontStyle.Italic) == System.Drawing.FontStyle.Italic;
                this.StruckOut = (value & System.Drawing.FontStyle.Strikeout) == System.Drawing.FontStyle.Strikeout;
            }
        }

        /// <summary>
        /// Get a unique key of this font
        /// </summary>
        internal string Key
        {
            // Concatenation of the name hash with height, escapement, style, underline and colour.
            // Fonts with equal keys are treated as one entry in FontTable. Character set and
            // family are not part of the key.
            get
            {
                int FN = this.fontName.GetHashCode();
                return
                    FN.ToString() +
                    this.Height.ToString() +
                    this.Escapement.ToString() +
                    this.Style.ToString() +
                    this.Underline.ToString() +
                    this.FontColor.ToString();
            }
        }
        #endregion

        private static System.Drawing.FontStyle FontStyle(string FontName, System.Drawing.FontStyle Style)
        {
            // This face is always returned italic, whatever style was asked for.
            if (FontName == "Monotype Corsiva")
            {
                return System.Drawing.FontStyle.Italic | Style;
            }
            else
                return Style;
        }
    }
}
