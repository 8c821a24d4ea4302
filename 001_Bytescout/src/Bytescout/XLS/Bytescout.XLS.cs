using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Bytescout.XLS
{
    /// <summary>
    /// Summary description for Range.
    /// </summary>
    public class Range
    {
        private Worksheet worksheet;
        private int frow;
        private int lrow;
        private int fcol;
        private int lcol;

        /// <summary>
        /// Range is a view over the inclusive block [fRow..lRow] x [fCol..lCol] of a worksheet; it
        /// holds no cell data of its own, and every setter writes straight through to the
        /// worksheet's cells.
        /// </summary>
        internal Range(int fRow, int lRow, int fCol, int lCol, Worksheet wSheet)
        {
            worksheet = wSheet;
            frow = fRow;
            lrow = lRow;
            fcol = fCol;
            lcol = lCol;
        }
        internal Range(BaseClasses.CellRangeAddress range, Worksheet wSheet)
        {
            worksheet = wSheet;
            frow = range.FirstRow;
            lrow = range.LastRow;
            fcol = range.FirstColumn;
            lcol = range.LastColumn;
        }

        /// <summary>
        /// Set value to a range of cells (Set only)
        /// </summary>
        public object Value
        {
            // Applies the value to every cell in the block, row by row then column by column. A
            // block with first > last in either dimension makes the loops empty and changes
            // nothing.
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).SetValue(value);
            }
        }
        /// <summary>
        /// Set formatted value to a range of cell (Set only)
        /// </summary>
        public string ValueFormatted
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).ValueFormatted = value;
            }
        }
        /// <summary>
        /// Set formula for a range of cells (Set only)
        /// </summary>
        public string Formula
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).Formula = value;
            }
        }
        /// <summary>
        /// Set cell type for a range of cells
        /// </summary>
        public Constants.CellType Type
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).Type = value;
            }
        }
        /// <summary>
        /// Set Font for a range of cell
        /// </summary>
        public Font Font
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).Font = value;
            }
        }
        /// <summary>
        /// Set color for font of a range of cell
        /// </summary>
        public System.Drawing.Color FontColor
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).FontColor = value;
            }
        }
        /// <summary>
        /// Set color index for font of a cell
        /// </summary>
        public byte FontColorIndex
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).FontColorIndex = value;
            }
        }
        /// <summary>
        /// Set font script style for font of a range of cells
        /// </summary>
        public Constants.FontEscapementType FontEscapement
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).FontEscapement = value;
            }
        }
        /// <summary>
        /// Set Underline style for font of a range of cell
        /// </summary>
        public Constants.FontUnderlineStyle FontUnderline
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).FontUnderline = value;
            }
        }
        /// <summary>
        /// Set Format of a range of cell
        /// </summary>
        public ExtendedFormat Format
        {
            set
            {
                // The format is passed through the workbook table once, before the loop, so every
                // cell in the block points at the same shared ExtendedFormat instead of one lookup
                // per cell.
                ExtendedFormat xf = worksheet.workBook.formats.Intern(value);
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).format = xf;
            }
        }
        /// <summary>
        /// Set is the range locked for changing or not. Worksheet protection must be enabled with EnableProtection method.
        /// </summary>
        public bool Locked
        {
            // Only the flag is stored here. It takes effect in the spreadsheet only when worksheet
            // protection is on.
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).Locked = value;
            }
        }
        /// <summary>
        /// Set does formula of a cell visible or not in UI of Excel. Worksheet protection must be enabled with EnableProtection method.
        /// </summary>
        public bool HiddenFormula
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).HiddenFormula = value;
            }
        }
        /// <summary>
        /// Set a horizontal aligment for a range of cells. Horizontal alignment of text in a cell will be display in Excel according to this property.
        /// </summary>
        public Constants.AlignmentHorizontal AlignmentHorizontal
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).AlignmentHorizontal = value;
            }
        }
        /// <summary>
        /// Set a vertical aligment for a range of cells. Vertical alignment of text in a cell will be display in Excel according to this property.
        /// </summary>
        public Constants.AlignmentVertical AlignmentVertical
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).AlignmentVertical = value;
            }
        }
        /// <summary>
        /// Set is the range wrapped or not
        /// </summary>
        public bool Wrap
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).Wrap = value;
            }
        }
        /// <summary>
        /// Set whether text of the cells is shrunk to fit
        /// </summary>
        public bool ShrinkToFit
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).ShrinkToFit = value;
            }
        }
        /// <summary>
        /// Set rotation of the text in a cell
        /// </summary>
        public byte Rotation
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).Rotation = value;
            }
        }
        /// <summary>
        /// Set indent of the text in a cell
        /// </summary>
        public byte Indent
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).Indent = value;
            }
        }
        /// <summary>
        /// Set direction of the text of a cell
        /// </summary>
        public Constants.ReadingOrder TextDirection
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).TextDirection = value;
            }
        }
        /// <summary>
        /// Set left border style of the range of cell
        /// </summary>
        public Constants.LineStyle LeftBorderStyle
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).LeftBorderStyle = value;
            }
        }
        /// <summary>
        /// Set right border style of the range of cells
        /// </summary>
        public Constants.LineStyle RightBorderStyle
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).RightBorderStyle = value;
            }
        }
        /// <summary>
        /// Set top border style of the range of cells
        /// </summary>
        public Constants.LineStyle TopBorderStyle
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).TopBorderStyle = value;
            }
        }
        /// <summary>
        /// Set bottom border style of the range of cells
        /// </summary>
        public Constants.LineStyle BottomBorderStyle
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).BottomBorderStyle = value;
            }
        }
        /// <summary>
        /// Set diagonal border style of the range of cells
        /// </summary>
        public Constants.LineStyle DiagonalBorderStyle
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).DiagonalBorderStyle = value;
            }
        }
        /// <summary>
        /// Set inner border style of the range of cells
        /// </summary>
        public Constants.LineStyle InnerBorderStyle
        {
            // Edges on the block's outline are skipped, so only borders between neighbouring cells
            // of the block change. For a 1x1 block nothing is written; for a single row only the
            // left and right borders between columns are set.
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                    {
                        if (c != fcol)
                            worksheet.Cell(r, c).LeftBorderStyle = value;
                        if (c != lcol)
                            worksheet.Cell(r, c).RightBorderStyle = value;
                        if (r != frow)
                            worksheet.Cell(r, c).TopBorderStyle = value;
                        if (r != lrow)
                            worksheet.Cell(r, c).BottomBorderStyle = value;
                    }
            }
        }
        /// <summary>
        /// Set outer border style of the range of cell
        /// </summary>
        public Constants.LineStyle OuterBorderStyle
        {
            // Only the outline is set: left and right on the first and last column of every row,
            // top and bottom on the first and last row of every column. When the block is one cell
            // wide, that cell gets both left and right. Corner cells are written twice with the
            // same value.
            set
            {
                for (int r = frow; r <= lrow; r++)
                {
                    worksheet.Cell(r, fcol).LeftBorderStyle = value;
                    worksheet.Cell(r, lcol).RightBorderStyle = value;
                }
                for (int c = fcol; c <= lcol; c++)
                {
                    worksheet.Cell(frow, c).TopBorderStyle = value;
                    worksheet.Cell(lrow, c).BottomBorderStyle = value;
                }
            }
        }

        /// <summary>
        /// Set left border color of the range of cells
        /// </summary>
        public Color LeftBorderColor
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).LeftBorderColor = value;
            }
        }
        /// <summary>
        /// Set right border color of the range of cells
        /// </summary>
        public Color RightBorderColor
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).RightBorderColor = value;
            }
        }
        /// <summary>
        /// Set top border color of the range of cells
        /// </summary>
        public Color TopBorderColor
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).TopBorderColor = value;
            }
        }
        /// <summary>
        /// Set bottom border color of the range of cells
        /// </summary>
        public Color BottomBorderColor
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).BottomBorderColor = value;
            }
        }
        /// <summary>
        /// Set diagonal border color of the range of cells
        /// </summary>
        public System.Drawing.Color DiagonalBorderColor
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).DiagonalBorderColor = value;
            }
        }
        /// <summary>
        /// Set inner border color of the range of cell
        /// </summary>
        public Color InnerBorderColor
        {
            // Same edge rule as InnerBorderStyle, applied to colours: outline edges keep their
            // colour and only shared edges inside the block change.
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                    {
                        if (c != fcol)
                            worksheet.Cell(r, c).LeftBorderColor = value;
                        if (c != lcol)
                            worksheet.Cell(r, c).RightBorderColor = value;
                        if (r != frow)
                            worksheet.Cell(r, c).TopBorderColor = value;
                        if (r != lrow)
                            worksheet.Cell(r, c).BottomBorderColor = value;
                    }
            }
        }
        /// <summary>
        /// Set outer border color of the range of cell
        /// </summary>
        public Color OuterBorderColor
        {
            // Same outline walk as OuterBorderStyle, applied to colours.
            set
            {
                for (int r = frow; r <= lrow; r++)
                {
                    worksheet.Cell(r, fcol).LeftBorderColor = value;
                    worksheet.Cell(r, lcol).RightBorderColor = value;
                }
                for (int c = fcol; c <= lcol; c++)
                {
                    worksheet.Cell(frow, c).TopBorderColor = value;
                    worksheet.Cell(lrow, c).BottomBorderColor = value;
                }
            }
        }
        /// <summary>
        /// Set whether the diagonal border line is goes a right down or no
        /// </summary>
        public bool IsDiagonalDownLine
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).IsDiagonalDownLine = value;
            }
        }
        /// <summary>
        /// Set whether the diagonal border line is goes a left down or no
        /// </summary>
        public bool IsDiagonalUpLine
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).IsDiagonalUpLine = value;
            }
        }
        /// <summary>
        /// Set a fill pattern for the range of cells - style of fill
        /// </summary>
        public Constants.PatternStyle FillPattern
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).FillPattern = value;
            }
        }
        /// <summary>
        /// Set a fill pattern for the range of cells - back color
        /// </summary>
        public System.Drawing.Color FillPatternBackColor
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).FillPatternBackColor = value;
            }
        }
        /// <summary>
        /// Set a fill pattern for the range of cells - color of line
        /// </summary>
        public System.Drawing.Color FillPatternForeColor
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).FillPatternForeColor = value;
            }
        }
        /// <summary>
        /// Merge cells from a range
        /// </summary>
        public void Merge()
        {
            // Indices of existing merged regions that lie wholly inside this block; these are
            // absorbed into the new region rather than rejected.
            List<ushort> overlaps = new List<ushort>();
            for (ushort i = 0; i < worksheet.mergedRanges.Count; i++)
            {
                BaseClasses.CellRangeAddress r = worksheet.mergedRanges[i];
                //try to find overlap and merge regions
                if (this.fcol <= r.LastColumn &&
                    r.FirstColumn <= this.lcol &&
                    this.frow <= r.LastRow &&
                    r.FirstRow <= this.lrow)
                {
                    //if cells into current new region have to be merged previously merge them all together
                    if (this.fcol <= r.FirstColumn &&
                        this.lcol >= r.LastColumn &&
                        this.frow <= r.FirstRow &&
                        this.lrow >= r.LastRow)
                    {
                        overlaps.Add(i);
                    }
                    else
                    {
                        throw new XLSException("Error of merging of cells");
                    }
                }
            }
            //find cell with cell value {cell can be null}
            for (int r1 = this.frow;
                worksheet.Cell(this.frow, this.fcol).stringValue == null &&
                r1 <= this.lrow;
                r1++)
            {
                for (int c = this.fcol; c <= this.lcol; c++)
                {
                    if (worksheet.Cell(r1, c).stringValue != null)
                    {
                        // Moves the first non-empty cell's value, font and format into the
                        // top-left cell, which is the only cell that keeps content after the
                        // merge.
                        worksheet.Cell(this.frow, this.fcol).Value = worksheet.Cell(r1, c).Value;
                        worksheet.Cell(this.frow, this.fcol).font = worksheet.Cell(r1, c).font;
                        worksheet.Cell(this.frow, this.fcol).format = worksheet.Cell(r1, c).format;
                        break;
                    }
                }
            }
            //clear data and set default font and format for new merged cells
            for (int c = this.fcol + 1; c <= this.lcol; c++)
            {
                worksheet.Cell(this.frow, c).Clear();
                worksheet.Cell(this.frow, c).font = worksheet.workBook.fonts[0];
                worksheet.Cell(this.frow, c).format = worksheet.workBook.formats[0];
            }
            for (int r = this.frow + 1; r <= this.lrow; r++)
                for (int c = this.fcol; c <= this.lcol; c++)
                {
                    worksheet.Cell(r, c).Clear();
                    worksheet.Cell(r, c).font = worksheet.workBook.fonts[0];
                    worksheet.Cell(r, c).format = worksheet.workBook.formats[0];
                }
                
            //save new merged region
            if (overlaps.Count == 0)
            {
                // No earlier region was absorbed, so the new region is appended. The ushort casts
                // truncate coordinates above 65535.
                worksheet.mergedRanges.Add(new BaseClasses.CellRangeAddress(
                    (ushort)this.frow,
                    (ushort)this.lrow,
                    (ushort)this.fcol,
                    (ushort)this.lcol
                    ));
                return;
            }

            // The first absorbed slot is reused for the new region. The others are removed from
            // the highest index down, so removals do not shift indices that are still to be
            // removed.
            worksheet.mergedRanges[overlaps[0]] =
                new BaseClasses.CellRangeAddress(
                    (ushort)this.frow,
                    (ushort)this.lrow,
                    (ushort)this.fcol,
                    (ushort)this.lcol
                    );
            for (int i = overlaps.Count - 1; i > 0; i--)
            {
                worksheet.mergedRanges.RemoveAt((int)overlaps[i]);
            }
        }
        /// <summary>
        /// UnMerge cells from a range
        /// </summary>
        public void UnMerge()
        {
            List<ushort> overlaps = new List<ushort>();
            // Uses the same overlap rule as Merge. A region that only partly overlaps the block
            // throws, and the regions list is left unchanged. Cell contents are never restored.
            for (ushort i = 0; i < worksheet.mergedRanges.Count; i++)
            {
                BaseClasses.CellRangeAddress r = worksheet.mergedRanges[i];
                //try to find overlapping merged regions
                if (this.fcol <= r.LastColumn &&
                    r.FirstColumn <= this.lcol &&
                    this.frow <= r.LastRow &&
                    r.FirstRow <= this.lrow)
                {
                    //only regions lying wholly inside the range can be unmerged
                    if (this.fcol <= r.FirstColumn &&
                        this.lcol >= r.LastColumn &&
                        this.frow <= r.FirstRow &&
                        this.lrow >= r.LastRow)
                    {
                        overlaps.Add(i);
                    }
                    else
                    {
                        throw new XLSException("Error of merging of cells");
                    }
                }
            }
            if (overlaps.Count > 0)
            {
                // Removal goes from the highest index down so earlier indices stay valid.
                for (int i = overlaps.Count - 1; i >= 0; i--)
                {
                    worksheet.mergedRanges.RemoveAt((int)overlaps[i]);
                }
            }
        }
        /// <summary>
        /// Set number format string for the range of cells
        /// </summary>
        public string NumberFormat
        {
            set
            {
                for (int r = frow; r <= lrow; r++)
                    for (int c = fcol; c <= lcol; c++)
                        worksheet.Cell(r, c).NumberFormat = value;
            }
        }

    }
}
