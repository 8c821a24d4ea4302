using System;

namespace Bytescout.XLS.BaseClasses
{
    /// <summary>
    /// Struct for position of cell
    /// </summary>
    public struct CellAddress
    {
        /// <summary>
        /// Row Index
        /// </summary>
        public int Row;

        /// <summary>
        /// Column Index
        /// </summary>
        public int Column;

        /// <summary>
        /// Row and Column are zero-based, as produced by ParseCell.
        /// </summary>
        public CellAddress(int Row, int Column)
        {
            this.Row = Row;
            this.Column = Column;
        }

    }
}
