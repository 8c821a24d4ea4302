using System;

namespace Bytescout.XLS.Constants
{
    /// <summary>
    /// Border line styles, the 4-bit BIFF8 values of the XF record.
    /// </summary>
    public enum LineStyle : byte
    {
        None = 0x00,
        Thin = 0x01,
        Medium = 0x02,
        Dashed = 0x03,
        Dotted = 0x04,
        Thick = 0x05,
        Double = 0x06,
        Hair = 0x07,
        MediumDashed = 0x08,
        ThinDashDotted = 0x09,
        MediumDashDotted = 0x0A,
        ThinDashDotDoted = 0x0B,
        MediumDashDotDotted = 0x0C,
        SlantedMediumDashDotted = 0x0D
    }

    /// <summary>
    /// Fill patterns, the 6-bit BIFF8 values of the XF record.
    /// </summary>
    public enum PatternStyle : byte
    {
        None = 0x00,
        Solid = 0x01,
        Gray50 = 0x02,
        Gray75 = 0x03,
        Gray25 = 0x04,
        Horizontal = 0x05,
        Vertical = 0x06,
        Down = 0x07,
        Up = 0x08,
        Checked = 0x09,
        ThickChecked = 0x0A,
        LightHorizontal = 0x0B,
        LightVertical = 0x0C,
        LightDown = 0x0D,
        LightUp = 0x0E,
        Grid = 0x0F,
        SemiGray75 = 0x10,
        Gray16 = 0x11,
        Gray8 = 0x12
    }

    /// <summary>
    /// Horizontal alignment, bits 0 to 2 of the alignment byte of the XF record.
    /// </summary>
    public enum AlignmentHorizontal : byte
    {
        General = 0x00,
        Left = 0x01,
        Centered = 0x02,
        Right = 0x03,
        Filled = 0x04,
        Justified = 0x05,
        CentredSelect = 0x06,
        Distributed = 0x07,
        ahCENTERED = Centered,
        ahRIGHT = Right
    }

    /// <summary>
    /// Vertical alignment, already shifted to bits 4 to 6 of the alignment byte.
    /// </summary>
    public enum AlignmentVertical : byte
    {
        Top = 0x00,
        Centered = 0x10,
        Bottom = 0x20,
        Justified = 0x30,
        Distributed = 0x40,
        aviCENTERED = Centered
    }

    /// <summary>
    /// Reading order, already shifted to bits 6 and 7 of the indent byte.
    /// </summary>
    public enum ReadingOrder : byte
    {
        Context = 0x00,
        LeftToRight = 0x40,
        RightToLeft = 0x80
    }

    /// <summary>
    /// Underline styles of the FONT record.
    /// </summary>
    public enum FontUnderlineStyle : byte
    {
        None = 0x00,
        Single = 0x01,
        Double = 0x02,
        SingleAccounting = 0x21,
        DoubleAccounting = 0x22
    }

    /// <summary>
    /// Escapement of the FONT record.
    /// </summary>
    public enum FontEscapementType : ushort
    {
        None = 0x00,
        Superscript = 0x01,
        Subscript = 0x02
    }

    /// <summary>
    /// Cell types; each value is the id of the BIFF record that stores such a cell.
    /// </summary>
    public enum CellType : ushort
    {
        FORMULA = 0x0006,
        LABELSST = 0x00FD,
        BLANK = 0x0201,
        NUMBER = 0x0203,
        LABEL = 0x0204,
        BOOLERR = 0x0205,
        RK = 0x027E
    }

    /// <summary>
    /// Substream types of the BOF record.
    /// </summary>
    public enum BIFFTYPE : ushort
    {
        WorkbookGlobals = 0x0005,
        Worksheet = 0x0010
    }

    /// <summary>
    /// BIFF8 record ids.
    /// </summary>
    public enum BIFFRECORDTYPE : ushort
    {
        EOF = 0x000A,
        FORMULA = 0x0006,
        EXTERNSHEET = 0x0017,
        NAME = 0x0018,
        EXTERNNAME = 0x0023,
        FILEPASS = 0x002F,
        FONT = 0x0031,
        CONTINUE = 0x003C,
        WINDOW1 = 0x003D,
        DEFCOLWIDTH = 0x0055,
        XCT = 0x0059,
        CRN = 0x005A,
        COLINFO = 0x007D,
        BOUNDSHEET = 0x0085,
        COUNTRY = 0x008C,
        PALETTE = 0x0092,
        STANDARDWIDTH = 0x0099,
        MULRK = 0x00BD,
        MULBLANK = 0x00BE,
        RSTRING = 0x00D6,
        DBCELL = 0x00D7,
        XF = 0x00E0,
        MERGEDCELLS = 0x00E5,
        SST = 0x00FC,
        LABELSST = 0x00FD,
        EXTSST = 0x00FF,
        SUPBOOK = 0x01AE,
        DIMENSIONS = 0x0200,
        BLANK = 0x0201,
        NUMBER = 0x0203,
        LABEL = 0x0204,
        BOOLERR = 0x0205,
        STRING = 0x0207,
        ROW = 0x0208,
        INDEX = 0x020B,
        ARRAY = 0x0221,
        DEFAULTROWHEIGHT = 0x0225,
        TABLEOP = 0x0236,
        WINDOW2 = 0x023E,
        RK = 0x027E,
        STYLE = 0x0293,
        FORMAT = 0x041E,
        SHRFMLA = 0x04BC,
        BOF = 0x0809,
        XFCRC = 0x087C,
        XFEXT = 0x087D
    }

    /// <summary>
    /// Kind of an XF record: a cell format or a style format (the style bit of the record).
    /// </summary>
    public enum XF_TYPE_PROT : byte
    {
        XF_CELL = 0x00,
        XF_STYLE = 0x04,
        StyleXF = XF_STYLE
    }

    /// <summary>
    /// BIFF8 error codes.
    /// </summary>
    public enum FORMULAERROR : byte
    {
        NULL = 0x00,
        DIV0 = 0x07,
        VALUE = 0x0F,
        REF = 0x17,
        NAME = 0x1D,
        NUM = 0x24,
        NA = 0x2A
    }

    /// <summary>
    /// Category of a number format.
    /// </summary>
    public enum FormatType
    {
        General,
        Decimal,
        Currency,
        Percent,
        Scientific,
        Fraction,
        DateTime,
        Text,
        Unknown
    }

    /// <summary>
    /// Where an opened document keeps its working copy.
    /// </summary>
    public enum CacheType
    {
        InMemory
    }

    /// <summary>
    /// Format of a document held in a stream.
    /// </summary>
    public enum StreamType
    {
        XLS,
        XLSX,
        ODS,
        CSV
    }

    /// <summary>
    /// Type of a compound file directory entry.
    /// </summary>
    public enum STGTY : byte
    {
        STGTY_STREAM = 2,
        STGTY_ROOT = 5
    }

    /// <summary>
    /// Colour of a compound file directory entry in the red-black tree.
    /// </summary>
    public enum DECOLOR : byte
    {
        DECOLOR_BLACK = 1
    }

    /// <summary>
    /// Built-in defined names, by their BIFF8 index.
    /// </summary>
    public enum BuiltInNames : byte
    {
        Consolidate_Area = 0x00,
        Auto_Open = 0x01,
        Auto_Close = 0x02,
        Extract = 0x03,
        Database = 0x04,
        Criteria = 0x05,
        Print_Area = 0x06,
        Print_Titles = 0x07,
        Recorder = 0x08,
        Data_Form = 0x09,
        Auto_Activate = 0x0A,
        Auto_Deactivate = 0x0B,
        Sheet_Title = 0x0C,
        _FilterDatabase = 0x0D
    }

    /// <summary>
    /// Palette indexes of the system colours used as automatic colours.
    /// </summary>
    internal static class PaletteIndex
    {
        internal const ushort CellBorders = 0x40;
        internal const ushort PatternBackGround = 0x41;
    }
}
