/*
 * Gives one worksheet column a width and its own style records, and reaches the column's cells,
 * which are stored in the rows. The indexer finds or appends the row, then lets Row's indexer
 * create the cell at columnIndex. Each style setter except Format and NumberFormat works the same
 * way. It derives a new font or extended-format record from the column's current one and keeps the
 * record returned by the workbook's font or format table. It then writes the same value to this
 * column's cell in every existing row. Row.SetCell and Row.InsertCell later read fontRecord and
 * formatRecord and give them to cells whenever they are not the workbook's first entries.
 */
using System;
using System.Drawing;
using System.Collections.Generic;

using Bytescout.XLS.BaseClasses;
using Bytescout.XLS.Constants;

namespace Bytescout.XLS
{
    public class Column
    {
        #region Private
        /// <summary>
        /// Owning worksheet. Every lookup of rows, of the workbook's font and format tables and of
        /// the default width goes through it.
        /// </summary>
        private Worksheet ws;

        /// <summary>
        /// Position of this column in the sheet, used as the cell index into each row. The Columns
        /// indexer rewrites it on every access, so after Insert or Delete shift the list, the value
        /// follows the column's new place.
        /// </summary>
        internal ushort columnIndex;
        protected int firstRowIndex = -1;
        protected int baseIndex = 0;

        /// <summary>
        /// Last index returned by FindOrAddFormat in the NumberFormat setter. It is passed on into
        /// the new extended format.
        /// </summary>
        internal ushort numberFormatIndex;
        internal ushort defaultFormatIndex = 15;
        /// <summary>
        /// These start as the workbook's first font and format entries. Row.SetCell and
        /// Row.InsertCell compare against those entries, so a column passes its records to new
        /// cells only once a setter has replaced them.
        /// </summary>
        internal BiffFont fontRecord;
        internal ExtendedFormat formatRecord;

        internal List<Cell> cells = new List<Cell>();
        /// <summary>
        /// Raw stored width, taken from the sheet's DefaultColumnWidth2 at construction and
        /// converted by Width.
        /// </summary>
        internal uint columnWidth;

        #endregion

        #region Constructors
        /// <summary>
        /// Reads index 0 of the workbook's font and format tables, so both must already hold an
        /// entry when a column is created.
        /// </summary>
        internal Column(Worksheet ParentSheet)
        {
            this.ws = ParentSheet;
            this.fontRecord = ws.workBook.fonts[0];
            this.formatRecord = ws.workBook.formats[0];
            this.columnWidth = ws.DefaultColumnWidth2;
        }
        #endregion

        #region Properties
        public uint Width
        {
            // The raw width counts 1/256 units of zeroDigitWidth. For example, a stored 2560 with
            // zeroDigitWidth 7 gives 2560 / 256 * 7 = 70.
            get { return (uint)Math.Round(columnWidth / 256d * ws.workBook.zeroDigitWidth); }
            // Writing subtracts 5 after scaling, stopping at 0, so a width written and read back
            // can come out slightly smaller. If defaultColWidth is an integer type, value /
            // defaultColWidth truncates before the multiplication.
            set { columnWidth = (uint)Math.Max(0, Math.Round(value / ws.workBook.zeroDigitWidth * 256d) - 5); }
        }

        /// <summary>
        /// Obtains a cell in the specified column.
        /// </summary>
        /// If there is no the cell with the specified index, automatically it generates.
        /// <param name="Index">Zero-based index of the cell to access.</param>
        public Cell this[int Index]
        {
            // An existing row hands back its cell at columnIndex, creating cells up to it if the
            // row is shorter. Otherwise rows are appended one at a time until Index is in range;
            // with 3 rows and Index 5, three rows are added. Only this path widens the sheet's
            // FirstRowIndex and LastRowIndex.
            get
            {
                if (Index < ws.Rows.Count) return ws.Rows[Index][this.columnIndex];
                while (Index >= ws.Rows.Count)
                {
                    ws.Rows.AppendRows(1);
                }
                // A FirstRowIndex of -1 means no row has been recorded yet, so the first appended
                // Index sets it.
                if (Index < ws.FirstRowIndex || ws.FirstRowIndex == -1) ws.FirstRowIndex = Index;
                if (Index > ws.LastRowIndex) ws.LastRowIndex = Index;
                return ws.Rows[Index][this.columnIndex];
            }
        }
        #endregion

        #region Common properties to all cells in a column.

        /// <summary>
        /// Font of the cell.
        /// </summary>
        public Font Font
        {
            get { return fontRecord.Font; }
            set
            {
                // The replacement record is built from value and the current record, and whatever
                // the font table returns is kept as the column's font.
                fontRecord = ws.workBook.fonts.GetOrAdd(new BiffFont(value, fontRecord));
                // Indexing each row at columnIndex creates any missing cells, so after this loop
                // every existing row reaches at least this column.
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].Font = value;
                }
            }
        }

        /// <summary>
        /// Font color of the cell.
        /// </summary>
        public Color FontColor
        {
            get { return fontRecord.FontColor; }
            set
            {
                // Rows appended after this call are not visited here. Their cells get fontRecord
                // from Row.SetCell when it differs from the workbook's first font.
                fontRecord = ws.workBook.fonts.GetOrAdd(new BiffFont(fontRecord, value));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].FontColor = value;
                }
            }
        }

        /// <summary>
        /// Font underline style of the cell.
        /// </summary>
        public FontUnderlineStyle FontUnderline
        {
            get { return fontRecord.Underline; }
            set
            {
                // Each cell is handed the underline value through its own setter, not fontRecord
                // itself.
                fontRecord = ws.workBook.fonts.GetOrAdd(new BiffFont(fontRecord, value));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].FontUnderline = value;
                }
            }
        }

        /// <summary>
        /// Format of the cell.
        /// </summary>
        public ExtendedFormat Format
        {
            get { return formatRecord; }
            // Only the column record is replaced and existing cells keep their format. Cells
            // created afterwards get it from Row.SetCell, and cells shifted by Row.InsertCell get
            // it there.
            set { formatRecord = ws.workBook.formats.Intern(value); }
        }

        /// <summary>
        /// Set Locked cell is true or false.
        /// </summary>
        public bool Locked
        {
            get { return formatRecord.LockedCell; }
            set
            {
                // LockedCell and HiddenFormula go through one constructor, so the current
                // HiddenFormula is passed back unchanged.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value, formatRecord.HiddenFormula));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].Locked = value;
                }
            }
        }

        /// <summary>
        /// Set Hidden formula is true or false.
        /// </summary>
        public bool HiddenFormula
        {
            get { return formatRecord.HiddenFormula; }
            set
            {
                // The current LockedCell is passed so only the formula flag changes.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LockedCell, value));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].HiddenFormula = value;
                }
            }
        }

        /// <summary>
        /// Alignment style of the cell.
        /// </summary>
        public AlignmentHorizontal AlignmentHorizontal
        {
            get { return formatRecord.HorAlignment; }
            set
            {
                // The two-argument ExtendedFormat overload is selected by the enum type of value.
                // The vertical alignment, text direction and fill pattern setters use the same
                // form with their own types.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].AlignmentHorizontal = value;
                }
            }
        }

        /// <summary>
        /// Vertical alignment style of the cell.
        /// </summary>
        public AlignmentVertical AlignmentVertical
        {
            get { return formatRecord.VertAlignment; }
            set
            {
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].AlignmentVertical = value;
                }
            }
        }

        /// <summary>
        /// Set this property is true or false, hence you will have a text wrapping in the cell.
        /// </summary>
        public bool Wrap
        {
            get { return formatRecord.TextWrap; }
            set
            {
                // TextWrap, Shrink and Merge share one constructor. Shrink and Merge are read from
                // the current record so they survive.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value, formatRecord.Shrink, formatRecord.Merge));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].Wrap = value;
                }
            }
        }

        /// <summary>
        /// Set this property is true or false, hence you will have a text shrink in the cell.
        /// </summary>
        public bool ShrinkToFit
        {
            get { return formatRecord.Shrink; }
            set
            {
                // Same three-flag constructor as Wrap, here keeping TextWrap and Merge.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.TextWrap, value, formatRecord.Merge));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].ShrinkToFit = value;
                }
            }
        }

        /// <summary>
        /// Degree of text rotation
        /// </summary>
        public byte Rotation
        {
            get { return formatRecord.Rotation; }
            set
            {
                // Rotation and Indent are set together, and passing the current Indent keeps it.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value, formatRecord.Indent));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].Rotation = value;
                }
            }
        }

        /// <summary>
        /// Indent value of the text.
        /// </summary>
        public byte Indent
        {
            get { return formatRecord.Indent; }
            set
            {
                // The current Rotation is passed so only the indent changes. Any byte value is
                // accepted.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.Rotation, value));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].Indent = value;
                }
            }
        }

        /// <summary>
        /// Text direction of the cell.
        /// </summary>
        public ReadingOrder TextDirection
        {
            get { return formatRecord.ReadingOrder; }
            set
            {
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].TextDirection = value;
                }
            }
        }

        /// <summary>
        /// Left style border of the cell.
        /// </summary>
        public LineStyle LeftBorderStyle
        {
            get
            {
                return formatRecord.LeftBorderStyle;
            }
            set
            {
                // The four-side style constructor needs every side, so the right, top and bottom
                // styles come from the current record.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value,
                                                                                    formatRecord.RightBorderStyle,
                                                                                    formatRecord.TopBorderStyle,
                                                                                    formatRecord.BottomBorderStyle));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].LeftBorderStyle = value;
                }
            }
        }

        /// <summary>
        /// Right style border of the cell.
        /// </summary>
        public LineStyle RightBorderStyle
        {
            get

            {
                return formatRecord.RightBorderStyle;
            }
            set
            {
                // Left, top and bottom styles are copied from the current record; only the right
                // side is new.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LeftBorderStyle,
                                                                                    value,
                                                                                    formatRecord.TopBorderStyle,
                                                                                    formatRecord.BottomBorderStyle));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].RightBorderStyle = value;
                }
            }
        }

        /// <summary>
        /// Top style border of the cell.
        /// </summary>
        public LineStyle TopBorderStyle
        {
            get
            {

                return formatRecord.TopBorderStyle;
            }
            set
            {
                // Left, right and bottom styles are kept; only the top side is new.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LeftBorderStyle,
                                                                                    formatRecord.RightBorderStyle,
                                                                                    value,
                                                                                    formatRecord.BottomBorderStyle));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].TopBorderStyle = value;
                }
            }
        }

        /// <summary>
        /// Bottom style border of the cell.
        /// </summary>
        public LineStyle BottomBorderStyle
        {
            get
            {
                return formatRecord.BottomBorderStyle;
            }
            set
            {
                // The three other sides are carried over while the bottom style changes.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LeftBorderStyle,
                                                                                    formatRecord.RightBorderStyle,
                                                                                    formatRecord.TopBorderStyle,
                                                                                    value));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].BottomBorderStyle = value;
                }
            }
        }

        /// <summary>
        /// Diagonal style border of the cell.
        /// </summary>
        public LineStyle DiagonalBorderStyle
        {
            get
            {
                return formatRecord.DiagonalBorderStyle;
            }
            set
            {
                // Diagonal lines use a separate constructor taking the down flag, the up flag, the
                // style and the color. Here only the style argument is new.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.IsDiagonalDownLine,
                                                                                    formatRecord.IsDiagonalUpLine,
                                                                                    value,
                                                                                    formatRecord.DiagonalBorderColor));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].DiagonalBorderStyle = value;
                }
            }
        }

        /// <summary>
        /// Left border color of the cell.
        /// </summary>
        public Color LeftBorderColor
        {
            get
            {
                return formatRecord.LeftBorderColor;
            }
            set
            {
                // Border colors follow the style setters with a four-color constructor, so the
                // right, top and bottom colors are kept.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value,
                                                                                    formatRecord.RightBorderColor,
                                                                                    formatRecord.TopBorderColor,
                                                                                    formatRecord.BottomBorderColor));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].LeftBorderColor = value;
                }
            }
        }

        /// <summary>
        /// Right border color of the cell.
        /// </summary>
        public Color RightBorderColor
        {
            get
            {
                return formatRecord.RightBorderColor;
            }
            set
            {
                // Left, top and bottom colors are read back so only the right color changes.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LeftBorderColor,
                                                                                    value,
                                                                                    formatRecord.TopBorderColor,
                                                                                    formatRecord.BottomBorderColor));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].RightBorderColor = value;
                }
            }
        }

        /// <summary>
        /// Top border color of the cell.
        /// </summary>
        public Color TopBorderColor
        {
            get
            {
                return formatRecord.TopBorderColor;
            }
            set
            {
                // Only the top color is new; the other three colors come from the current record.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LeftBorderColor,
                                                                                    formatRecord.RightBorderColor,
                                                                                    value,
                                                                                    formatRecord.BottomBorderColor));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].TopBorderColor = value;
                }
            }
        }

        /// <summary>
        /// Bottom border color of the cell.
        /// </summary>
        public Color BottomBorderColor
        {
            get
            {
                return formatRecord.BottomBorderColor;
            }
            set
            {
                // The three other colors are carried over while the bottom color changes.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LeftBorderColor,
                                                                                    formatRecord.RightBorderColor,
                                                                                    formatRecord.TopBorderColor,
                                                                                    value));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].BottomBorderColor = value;
                }
            }
        }

        /// <summary>
        /// Diagonal border color of the cell.
        /// </summary>
        public Color DiagonalBorderColor
        {
            get
            {
                return formatRecord.DiagonalBorderColor;
            }
            set
            {
                // Only the diagonal color changes; both line flags and the diagonal style are
                // carried over.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.IsDiagonalDownLine,
                                                                                    formatRecord.IsDiagonalUpLine,
                                                                                    formatRecord.DiagonalBorderStyle,
                                                                                    value));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].DiagonalBorderColor = value;
                }
            }
        }

        /// <summary>
        /// Has the cell diagonal down line or not.
        /// </summary>
        public bool IsDiagonalDownLine
        {
            get
            {
                return formatRecord.IsDiagonalDownLine;
            }
            set
            {
                // Setting the down line keeps the up line, the diagonal style and its color.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value,
                                                                                    formatRecord.IsDiagonalUpLine,
                                                                                    formatRecord.DiagonalBorderStyle,
                                                                                    formatRecord.DiagonalBorderColor));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].IsDiagonalDownLine = value;
                }
            }
        }

        /// <summary>
        /// Has the cell diagonal up line or not.
        /// </summary>
        public bool IsDiagonalUpLine
        {
            get
            {
                return formatRecord.IsDiagonalUpLine;
            }
            set
            {
                // The down line, diagonal style and color are kept while the up line flag changes.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.IsDiagonalDownLine,
                                                                                    value,
                                                                                    formatRecord.DiagonalBorderStyle,
                                                                                    formatRecord.DiagonalBorderColor));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].IsDiagonalUpLine = value;
                }
            }
        }

        /// <summary>
        /// Background style pattern of the cell.
        /// </summary>
        public PatternStyle FillPattern
        {
            get { return formatRecord.FillPattern; }
            set
            {
                // Uses the enum-typed two-argument constructor shared with the alignment setters.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].FillPattern = value;
                }
            }
        }

        /// <summary>
        /// Pattern background color of the cell.
        /// </summary>
        public Color FillPatternBackColor
        {
            get
            {
                return formatRecord.PatternBackgroundColor;
            }
            set
            {
                // Background and foreground colors share one constructor, so the current
                // foreground is kept.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value,
                                                                                    formatRecord.PatternForeColor));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].FillPatternBackColor = value;
                }
            }
        }

        /// <summary>
        /// Pattern foreground color of the cell.
        /// </summary>
        public Color FillPatternForeColor
        {
            get
            {
                return formatRecord.PatternForeColor;
            }
            set
            {
                // The current background color is kept while the foreground changes.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.PatternBackgroundColor,
                                                                                    value));
                for (int x = 0; x < ws.Rows.Count; x++)
                {
                    ws.Rows[x][columnIndex].FillPatternForeColor = value;
                }
            }
        }

        /// <summary>
        /// Format of the value of the cell.
        /// </summary>
        public string NumberFormat
        {
            // Reads the format string by the NumberFormatIndex of the column's current record, so
            // a number format set through Format shows here too.
            get { return ws.workBook.recordSet.GetFormat(formatRecord.NumberFormatIndex); }
            set
            {
                // FindOrAddFormat gives the index of the string in the workbook's record set. The
                // new extended format takes that index together with the current font index.
                // Unlike most setters, nothing is pushed to existing cells.
                this.numberFormatIndex = ws.workBook.recordSet.FindOrAddFormat(value);
                this.formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.FontRecordIndex,
                                                                                            numberFormatIndex));
            }
        }
        #endregion

    }
}
