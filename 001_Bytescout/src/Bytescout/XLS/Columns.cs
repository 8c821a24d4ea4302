/*
 * Keeps the Column objects of one worksheet and reshapes cells and merged ranges when columns are
 * inserted or deleted. The indexer creates Column objects on demand. Insert and Delete first work
 * row by row through Row.InsertCell and Row.DeleteCell. They then shift columnCollection and the
 * worksheet's mergedRanges to match. A column's position is held only in columnIndex, which the
 * indexer refreshes on each access.
 */
using System;
using System.Collections.Generic;

using Bytescout.XLS.BaseClasses;
using Bytescout.XLS.Constants;

namespace Bytescout.XLS
{
    public class Columns
    {
        #region Private
        private XLSWorkBook wb;
        private Worksheet ws;
        /// <summary>
        /// Holds a Column only up to the highest index asked for or inserted. Count reports this
        /// length, not the width the rows use.
        /// </summary>
        private List<Column> columnCollection = new List<Column>();
        #endregion

        #region Constructors
        internal Columns(XLSWorkBook workbook, Worksheet ParentSheet)
        {
            this.wb = workbook;
            this.ws = ParentSheet;
        }
        #endregion

        #region Properties
        public Column this[int Index]
        {
            get
            {
                // Pads the list so that Index exists; with Count 2 and Index 4, three columns are
                // added. A negative Index skips the loop and the list access throws
                // ArgumentOutOfRangeException.
                while (Index > columnCollection.Count - 1)
                {
                    columnCollection.Add(new Column(ws));
                }
                // Rewritten on every access because Insert and Delete shift entries without
                // updating their columnIndex.
                columnCollection[Index].columnIndex = (ushort)Index;
                return columnCollection[Index];
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Insert the column.
        /// </summary>
        /// <param name="Index">Index of the column.</param>
        /// <param name="ColumnCount">The number of columns you want to insert.</param>
        public void Insert(int Index, int ColumnCount)
        {
            // A row that ends before Index is grown instead of shifted. Touching each cell from
            // colMax + 1 to Index + ColumnCount - 1 creates it through Row's indexer; with colMax
            // 1, Index 3 and ColumnCount 2, cells 2, 3 and 4 are created.
            for (int x = 0; x < ws.Rows.Count; x++)
            {
                if (ws.Rows[x].colMax < Index)
                {
                    for (int y = ws.Rows[x].colMax + 1; y < Index + ColumnCount; y++)
                    {
                        Cell c = ws.Rows[x][y];
                    }
                }
                else
                {
                    ws.Rows[x].InsertCell(Index, ColumnCount);
                }
                // The cells at Index up to Index + ColumnCount - 1 then take the row's font and
                // format when the row has its own, as Row.SetCell does for the cells it creates.
                for (int i = Index; i < Index + ColumnCount; i++)
                {
                    if (ws.Rows[x].fontRecord != wb.fonts[0]) ws.Rows[x][i].font = ws.Rows[x].fontRecord;
                    if (ws.Rows[x].formatRecord != wb.formats[0]) ws.Rows[x][i].format = ws.Rows[x].formatRecord;
                }
            }
            // Past the end, the list is padded until it has Index + ColumnCount + 1 entries.
            // Otherwise ColumnCount fresh Column objects are inserted at Index, moving later
            // columns right.
            if (columnCollection.Count <= Index) { for (int z = columnCollection.Count; z <= Index + ColumnCount; z++) { columnCollection.Add(new Column(ws)); } }
            else
            {
                for (int z = 0; z < ColumnCount; z++) { columnCollection.Insert(Index, new Column(ws)); }
            }

            // A range that strictly contains Index is widened by ColumnCount. A range starting
            // at or after Index is moved right by ColumnCount. Ranges that end before Index are
            // left alone.
            for (int d = 0; d < ws.mergedRanges.Count; d++)
            {
                if (Index <= ws.mergedRanges[d].LastColumn)
                {
                    if (Index > ws.mergedRanges[d].FirstColumn)
                    {
                        CellRangeAddress range =  ws.mergedRanges[d];
                        range.LastColumn = ws.mergedRanges[d].LastColumn + ColumnCount;
                        ws.mergedRanges[d] = range;
                    }
                    else
                    {
                        CellRangeAddress range = ws.mergedRanges[d];
                        range.FirstColumn = ws.mergedRanges[d].FirstColumn + ColumnCount;
                        range.LastColumn = ws.mergedRanges[d].LastColumn + ColumnCount;
                        ws.mergedRanges[d] = range;
                    }
                }
            }
        }

        /// <summary>
        /// Insert the column.
        /// </summary>
        /// <param name="Index">Index of the column.</param>
        public void Insert(int Index)
        {
            Insert(Index, 1);
        }

        /// <summary>
        /// Remove the columns.
        /// </summary>
        /// <param name="First">First index of the column.</param>
        /// <param name="Last">Last index of the column.</param>
        public void Delete(int First, int Last)
        {
            // Each row loses only the cells it has. With colMax 4, Delete(3, 6) removes cells 3
            // and 4, and a row ending before First is left as it is.
            for (int x = 0; x < ws.Rows.Count; x++)
            {
                if (Last <= ws.Rows[x].colMax)
                {
                    ws.Rows[x].DeleteCell(First, Last);
                }
                else if (First <= ws.Rows[x].colMax)
                {
                    ws.Rows[x].DeleteCell(First, ws.Rows[x].colMax);
                }
            }

            // Clamped to the list end: with 5 columns, Delete(3, 8) removes entries 3 and 4.
            if (First < columnCollection.Count) columnCollection.RemoveRange(First, Math.Min(Last, columnCollection.Count - 1) - First + 1);

            // The ranges are walked backwards so that RemoveAt does not skip the entry after a
            // removed one. Ranges overlapping First..Last are changed; ranges after Last are moved left.
            for (int d = ws.mergedRanges.Count - 1; d >= 0; d--)
            {
                if (First <= ws.mergedRanges[d].LastColumn &&
                    Last >= ws.mergedRanges[d].FirstColumn)
                {
                    // A range starting before First keeps its left part. If it ends inside the
                    // span it is cut to end at First - 1: 2..4 with Delete(3, 6) becomes 2..2.
                    // Otherwise it shrinks by the span width: 2..7 with Delete(4, 5) becomes 2..5.
                    // An overlapping range that starts at or after First is removed.
                    if (ws.mergedRanges[d].FirstColumn < First)
                    {
                        CellRangeAddress range = ws.mergedRanges[d];
                        if (ws.mergedRanges[d].LastColumn < Last)
                        {
                            range.LastColumn = range.LastColumn - (range.LastColumn - First + 1);
                        }
                        else
                        {
                            range.LastColumn = range.LastColumn - (Last - First + 1);
                        }
                        ws.mergedRanges[d] = range;
                    }
                    else { ws.mergedRanges.RemoveAt(d); }
                }
                else if (ws.mergedRanges[d].FirstColumn > Last)
                {
                    CellRangeAddress range = ws.mergedRanges[d];
                    // A range lying wholly after Last moves left by the span width: 8..9 with
                    // Delete(3, 5) becomes 5..6.
                    range.FirstColumn = range.FirstColumn - (Last - First + 1);
                    range.LastColumn = range.LastColumn - (Last - First + 1);
                    ws.mergedRanges[d] = range;
                }
            }
        }

        /// <summary>
        /// Remove the columns.
        /// </summary>
        /// <param name="Index">Index of the column.</param>
        public void Delete(int Index)
        {
            Delete(Index, Index);
        }
        #endregion

        #region Public
        public int Count { get { return columnCollection.Count; } }
        #endregion
    }
}
