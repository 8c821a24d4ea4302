/*
 * Holds one worksheet row as a list of cells indexed by column position, grown on demand, together
 * with a raw height and a row-level font and extended format. Columns.Insert and Columns.Delete
 * reshape the list through InsertCell and DeleteCell, and compare positions with colMax to decide
 * whether a row must grow or only lose the cells it has. A row record that differs from the
 * workbook's first entry is given by SetCell to each cell it appends, and the same records are
 * shared with Columns.Insert. Height turns the stored value into a display figure using the
 * workbook's dpiY.
 */
using System;
using System.Drawing;
using System.Collections.Generic;

using Bytescout.XLS.BaseClasses;
using Bytescout.XLS.Constants;

namespace Bytescout.XLS
{
    /// <summary>
    /// A row of one worksheet. Cells are created lazily by the indexer and carry the row's own font
    /// and format records (or their column's), which the row-wide setters below replace for every
    /// existing cell.
    /// </summary>
    public class Row
    {
        #region Private
        private Worksheet ws;

        /// <summary>
        /// Stays -1 until the indexer first grows the row, then becomes 0; colMin reports it.
        /// </summary>
        protected int firstUsedIndex = -1;
        /// <summary>
        /// Highest Index that made the indexer grow the row. An index already in range never
        /// updates it.
        /// </summary>
        protected int maxUsedIndex = 0;

        internal ushort defaultWidth = 0x0100;
        /// <summary>
        /// These start as the workbook's first font and format. SetCell and Columns.Insert hand
        /// them to cells only after a setter has replaced them.
        /// </summary>
        internal BiffFont fontRecord;
        internal ExtendedFormat formatRecord;

        /// <summary>
        /// Entry i is the cell in column i. InsertCell and DeleteCell shift later cells so this
        /// mapping follows the columns.
        /// </summary>
        internal List<Cell> cells = new List<Cell>();
        /// <summary>
        /// Last index returned by FindOrAddFormat in the NumberFormat setter. It is passed on into
        /// the new extended format.
        /// </summary>
        internal ushort numberFormatIndex;
        internal ushort defaultFormatIndex = 15;
        /// <summary>
        /// Raw height, starting from the sheet's DefaultRowHeight.
        /// </summary>
        internal uint rowHeight;
        #endregion

        #region Constructors
        internal Row(Worksheet ParentSheet)
        {
            this.ws = ParentSheet;
            this.fontRecord = ws.workBook.fonts[0];
            this.formatRecord = ws.workBook.formats[0];
            this.rowHeight = ws.DefaultRowHeight;
        }
        #endregion

        #region Properties
        public uint Height
        {
            // The stored value is divided by 20 and by 74, scaled by dpiY and rounded up. For
            // example, 300 at dpiY 96 gives 300 / 20 / 74 * 96 ≈ 19.46, so 20.
            get { return (uint)Math.Ceiling(rowHeight / 20d / 74d * ws.workBook.dpiY); }
            set { rowHeight = value * ws.workBook.standardWidth; }
        }

        public Cell this[int Index]
        {
            get
            {
                // An index in range returns the existing cell without touching firstUsedIndex or
                // maxUsedIndex.
                if (Index >= 0 && Index < cells.Count) return cells[Index];
                // Cells are appended one at a time through SetCell, so each new cell gets its
                // column or row style as it is created; with 2 cells and Index 4, three cells are
                // added. A negative Index fails the first test, skips this loop and throws
                // ArgumentOutOfRangeException at cells[Index].
                while (Index > cells.Count - 1)
                {
                    SetCell();
                }
                // Set to 0 rather than Index, because the cells before Index are created too, so
                // colMin is 0 once the indexer has grown the row.
                if (firstUsedIndex == -1) firstUsedIndex = 0;
                if (Index > maxUsedIndex) maxUsedIndex = Index;
                return cells[Index];
            }
        }

        /// <summary>
        /// Appends one cell at the end of the row and gives it this row's font and format, or its
        /// column's where the row keeps the defaults.
        /// </summary>
        private void SetCell()
        {
            // The new cell is always placed at the end, so its column is cells.Count - 1.
            cells.Add(new Cell(ws));
            int last = cells.Count - 1;
            // Only reads a column that already exists, since ws.Columns[last] would otherwise pad
            // the column list with new Column objects. Count >= cells.Count means an entry exists
            // at index last.
            if (ws.Columns.Count >= cells.Count)
            {
                if (ws.Columns[last].fontRecord != ws.workBook.fonts[0]) cells[last].font = ws.Columns[last].fontRecord;
                if (ws.Columns[last].formatRecord != ws.workBook.formats[0]) cells[last].format = ws.Columns[last].formatRecord;
            }
            // These two assignments run last, so a row font or format other than the default
            // overrides whatever the column step assigned above.
            if (fontRecord != ws.workBook.fonts[0]) cells[last].font = fontRecord;
            if (formatRecord != ws.workBook.formats[0]) cells[last].format = formatRecord;
        }

        /// <summary>
        /// -1 before the indexer has grown the row and 0 after. InsertCell and DeleteCell do not
        /// move it.
        /// </summary>
        public int colMin { get { return firstUsedIndex; } }

        /// <summary>
        /// -1 for a row with no cells. Columns.Insert compares it with the insert position to
        /// choose between growing the row and shifting its cells, and Columns.Delete uses it to
        /// clamp the deleted span.
        /// </summary>
        public int colMax { get { return cells.Count - 1; } }

        /// <summary>
        /// Get the number of cells in the row.
        /// \en
        /// \~russian Число солбцов в строке.
        /// \~ 
        /// </summary>
        public int ColCount { get { return cells.Count; } }


        /// <summary>
        /// Determines empty cells in a row.
        /// </summary>
        public bool IsNotEmptySells
        {
            get
            {
                // Returns true at the first cell whose Value is not an empty string or whose
                // defaultFlags differs from 15. A row with no cells returns false.
                for (int x = 0; x < cells.Count; x++)
                {
                    if (cells[x].Value != "" || cells[x].defaultFlags != 15) { return true; }
                }
                return false;
            }
        }

        /// <summary>
        /// Insert the cell.
        /// </summary>
        /// <param name="Index">Column index to insert the cell.</param>
        /// <param name="CellCount">Number of cells to insert.</param>
        public void InsertCell(int Index, int CellCount)
        {
            // Before the insert, each existing cell from Index on whose column has its own font or
            // format receives that record. They thus carry the style of the column they stood in
            // before moving right by CellCount. The bound on ws.Columns.Count avoids creating
            // Column objects.
            for (int x = Index; x < ws.Columns.Count && x < cells.Count; x++)
            {
                if (ws.Columns[x].fontRecord != ws.workBook.fonts[0]) cells[x].font = ws.Columns[x].fontRecord;
                if (ws.Columns[x].formatRecord != ws.workBook.formats[0]) cells[x].format = ws.Columns[x].formatRecord;
            }

            // New cells start plain, since SetCell is bypassed here; Columns.Insert applies the
            // row's records to them afterwards.
            for (int y = 0; y < CellCount; y++)
            {
                // List.Insert accepts Index only up to cells.Count. Columns.Insert calls this only
                // when colMax >= Index, which keeps Index inside the list. Each insert pushes the
                // previous new cell right, and all are created the same way.
                cells.Insert(Index, new Cell(ws));
            }
        }

        /// <summary>
        /// Remove cells.
        /// \ru
        /// Удаляет ячейки из строки.
        /// \en
        /// \~russian Удаляет ячейки из строки.
        /// \~
        /// </summary>
        /// <param name="First">Column index to remove cell (first index).</param>
        /// <param name="Last">Column index to remove cell (last index).</param>
        public void DeleteCell(int First, int Last)
        {
            // Removes from Last down to First, so each RemoveAt leaves the lower indices still to
            // be removed in place. First > Last removes nothing. Last must be below cells.Count,
            // which Columns.Delete ensures by clamping to colMax.
            for (int x = Last; x >= First; x--)
            {
                cells.RemoveAt(x);
            }
        }
        #endregion

        #region Common properties to all cells in a row.

        /// <summary>
        /// Font of the cell.
        /// </summary>
        public Font Font
        {
            get { return fontRecord.Font; }
            set
            {
                // Unlike the column setter, only cells the row already holds are updated and
                // nothing is created. Cells appended later get fontRecord through SetCell instead.
                fontRecord = ws.workBook.fonts.GetOrAdd(new BiffFont(value, fontRecord));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].Font = value;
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
                // Each cell receives the color itself through its own setter, not the row's
                // record.
                fontRecord = ws.workBook.fonts.GetOrAdd(new BiffFont(fontRecord, value));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].FontColor = value;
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
                // The underline variant of the BiffFont constructor derives the new record from
                // the row's current font.
                fontRecord = ws.workBook.fonts.GetOrAdd(new BiffFont(fontRecord, value));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].FontUnderline = value;
                }
            }
        }

        /// <summary>
        /// Format of the cell.
        /// </summary>
        public ExtendedFormat Format
        {
            get { return formatRecord; }
            // Only the row record changes and existing cells keep their format. The new record
            // reaches cells through SetCell and Columns.Insert.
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
                // Lock and hidden-formula flags share one ExtendedFormat constructor, so the
                // current HiddenFormula is passed to keep it.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value, formatRecord.HiddenFormula));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].Locked = value;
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
                // Mirror of Locked: the current LockedCell is passed through unchanged.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LockedCell, value));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].HiddenFormula = value;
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
                // The two-argument ExtendedFormat constructor is picked by the enum type of value.
                // AlignmentVertical, TextDirection and FillPattern use the same form with their
                // own types.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].AlignmentHorizontal = value;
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
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].AlignmentVertical = value;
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
                // Wrap, shrink and merge flags travel together. Merge is only carried over from
                // the current record, and no setter in this class changes it.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value, formatRecord.Shrink, formatRecord.Merge));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].Wrap = value;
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
                // Same three-flag constructor as Wrap, with the current TextWrap kept.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.TextWrap, value, formatRecord.Merge));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].ShrinkToFit = value;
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
                // Rotation and Indent share a constructor, and the current Indent is passed so
                // only the rotation changes.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value, formatRecord.Indent));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].Rotation = value;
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
                // Any byte value is accepted, and the current Rotation is kept.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.Rotation, value));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].Indent = value;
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
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].TextDirection = value;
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
                // The four-side style constructor rebuilds all sides, so the right, top and bottom
                // styles are read back from the current record to keep them.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value,
                                                                                    formatRecord.RightBorderStyle,
                                                                                    formatRecord.TopBorderStyle,
                                                                                    formatRecord.BottomBorderStyle));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].LeftBorderStyle = value;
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
                // Only the right side is new; the left, top and bottom styles are carried over.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LeftBorderStyle,
                                                                                    value,
                                                                                    formatRecord.TopBorderStyle,
                                                                                    formatRecord.BottomBorderStyle));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].RightBorderStyle = value;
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
                // Only the top style is new; the other three sides are carried over.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LeftBorderStyle,
                                                                                    formatRecord.RightBorderStyle,
                                                                                    value,
                                                                                    formatRecord.BottomBorderStyle));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].TopBorderStyle = value;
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
                // The bottom style changes while the other three sides are kept.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LeftBorderStyle,
                                                                                    formatRecord.RightBorderStyle,
                                                                                    formatRecord.TopBorderStyle,
                                                                                    value));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].BottomBorderStyle = value;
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
                // Diagonal settings use their own constructor with both line flags, the style and
                // the color. Only the style argument is new here.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.IsDiagonalDownLine,
                                                                                    formatRecord.IsDiagonalUpLine,
                                                                                    value,
                                                                                    formatRecord.DiagonalBorderColor));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].DiagonalBorderStyle = value;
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
                // Border colors mirror the style setters with a four-color constructor, so the
                // other three colors come from the current record.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value,
                                                                                    formatRecord.RightBorderColor,
                                                                                    formatRecord.TopBorderColor,
                                                                                    formatRecord.BottomBorderColor));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].LeftBorderColor = value;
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
                // Only the right color is new; the left, top and bottom colors are kept.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LeftBorderColor,
                                                                                    value,
                                                                                    formatRecord.TopBorderColor,
                                                                                    formatRecord.BottomBorderColor));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].RightBorderColor = value;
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
                // The top color changes while the other three colors are carried over.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LeftBorderColor,
                                                                                    formatRecord.RightBorderColor,
                                                                                    value,
                                                                                    formatRecord.BottomBorderColor));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].TopBorderColor = value;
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
                // The bottom color changes while the other three colors are carried over.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.LeftBorderColor,
                                                                                    formatRecord.RightBorderColor,
                                                                                    formatRecord.TopBorderColor,
                                                                                    value));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].BottomBorderColor = value;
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
                // Only the diagonal color is new; both line flags and the diagonal style are kept.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.IsDiagonalDownLine,
                                                                                    formatRecord.IsDiagonalUpLine,
                                                                                    formatRecord.DiagonalBorderStyle,
                                                                                    value));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].DiagonalBorderColor = value;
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
                // Turning the down line on or off keeps the up line, the diagonal style and its
                // color.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, value,
                                                                                    formatRecord.IsDiagonalUpLine,
                                                                                    formatRecord.DiagonalBorderStyle,
                                                                                    formatRecord.DiagonalBorderColor));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].IsDiagonalDownLine = value;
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
                // The down line, diagonal style and color are carried over while the up flag
                // changes.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.IsDiagonalDownLine,
                                                                                    value,
                                                                                    formatRecord.DiagonalBorderStyle,
                                                                                    formatRecord.DiagonalBorderColor));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].IsDiagonalUpLine = value;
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
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].FillPattern = value;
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
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].FillPatternBackColor = value;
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
                // The current background is kept while the foreground color changes.
                formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.PatternBackgroundColor,
                                                                                    value));
                for (int x = 0; x < this.cells.Count; x++)
                {
                    this.cells[x].FillPatternForeColor = value;
                }
            }
        }

        /// <summary>
        /// Format of the value of the cell.
        /// </summary>
        public string NumberFormat
        {
            // Reads the string back by the current format's NumberFormatIndex, so it reflects
            // Format assignments as well as this setter.
            get { return ws.workBook.recordSet.GetFormat(formatRecord.NumberFormatIndex); }
            set
            {
                // FindOrAddFormat returns the index of the format string in the workbook's record
                // set, and the new extended format keeps the current font index with it. Existing
                // cells are not updated, so only cells created afterwards pick this up.
                this.numberFormatIndex = ws.workBook.recordSet.FindOrAddFormat(value);
                this.formatRecord = ws.workBook.formats.Intern(new ExtendedFormat(formatRecord, formatRecord.FontRecordIndex,
                                                                                            numberFormatIndex));
            }
        }
        #endregion
    }
}
