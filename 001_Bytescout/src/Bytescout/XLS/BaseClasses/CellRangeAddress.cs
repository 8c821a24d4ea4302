/*
 * Holds a rectangular block of cells as first and last row and column. ParseRange fills it from
 * ParseCell results, and a single cell has equal first and last values.
 */
namespace Bytescout.XLS.BaseClasses
{    /// <summary>
    /// Struct for cell range
    /// </summary>
    public struct CellRangeAddress
    {
        public int FirstRow;

        public int LastRow;

        public int FirstColumn;

        public int LastColumn;

        public CellRangeAddress(int firstRow, int lastRow, int firstColumn, int lastColumn)
        {
            FirstRow = firstRow;
            LastRow = lastRow;
            FirstColumn = firstColumn;
            LastColumn = lastColumn;
        }
    }
}
