/*
 * Plain value types that hold workbook style data: a pattern fill made of background and
 * foreground colors plus a pattern style, a Fill that wraps it, the color and line style of a
 * border, a named color-scheme entry, and an XF cell format. An XF does not carry fonts, fills,
 * borders or number formats itself. It holds ushort ids for them, with an apply flag for each
 * group, so it only has meaning next to the tables those ids index.
 */
using System.Drawing;
using Bytescout.XLS;
using Constants = Bytescout.XLS.Constants;
namespace Bytescout.OpenXml
{
    internal struct patternFill
    {
        public Color bgColor;
        public Color fgColor;
        public Constants.PatternStyle patternType;
        public patternFill(Color Background, Color Foreground, Constants.PatternStyle Pattern)
        {
            this.bgColor = Background;
            this.fgColor = Foreground;
            this.patternType = Pattern;
        }
    }
    /// <summary>
    /// The four id fields and xfId are indexes rather than data, so copying an XF copies references
    /// to shared entries, not the entries themselves.
    /// </summary>
    internal struct XF
    {
        public Alignment alignment;
        public Protection protection;
        public bool applyAlignment;
        public bool applyBorder;
        public bool applyFill;
        public bool applyFont;
        public bool applyNumberFormat;
        public bool applyProtection;
        public ushort borderId;
        public ushort fillId;
        public ushort fontId;
        public ushort numFmtId;
        public bool pivotButton;
        public bool quotePrefix;
        public ushort xfId;
        /// <summary>
        /// Builds a base format: every apply flag is true, every id including xfId is zero,
        /// pivotButton and quotePrefix are off, and alignment and protection take their default
        /// values.
        /// </summary>
        public XF(bool apply)
        {
            xfId = 0;
            alignment = default(Alignment);
            protection = default(Protection);
            applyAlignment = true;
            applyBorder = true;
            applyFill = true;
            applyFont = true;
            applyNumberFormat = true;
            applyProtection = true;
            borderId = 0;
            fillId = 0;
            fontId = 0;
            numFmtId = 0;
            pivotButton = false;
            quotePrefix = false;
        }
        /// <summary>
        /// Copies every field of XFormat except xfId, which takes Id, so the result differs from
        /// XFormat only in that one index.
        /// </summary>
        public XF(XF XFormat, ushort Id)
        {
            xfId = Id;
            alignment = XFormat.alignment;
            protection = XFormat.protection;
            applyAlignment = XFormat.applyAlignment;
            applyBorder = XFormat.applyBorder;
            applyFill = XFormat.applyFill;
            applyFont = XFormat.applyFont;
            applyNumberFormat = XFormat.applyNumberFormat;
            applyProtection = XFormat.applyProtection;
            borderId = XFormat.borderId;
            fillId = XFormat.fillId;
            fontId = XFormat.fontId;
            numFmtId = XFormat.numFmtId;
            pivotButton = XFormat.pivotButton;
            quotePrefix = XFormat.quotePrefix;
        }
    }
    internal struct Fill
    {
        public patternFill pattern;
        public Fill(patternFill Pattern)
        {
            this.pattern = Pattern;
        }
    }
    internal struct BorderStyle
    {
        public Color color;
        public Bytescout.XLS.Constants.LineStyle style;
        public BorderStyle(Color Color, Bytescout.XLS.Constants.LineStyle Style)
        {
            this.color = Color;
            this.style = Style;
        }
    }
    internal struct ColorSchemeElement
    {
        public string name;
        public Color color;
        public ColorSchemeElement(string Name, Color Color)
        {
            name = Name;
            color = Color;
        }
    }
}
