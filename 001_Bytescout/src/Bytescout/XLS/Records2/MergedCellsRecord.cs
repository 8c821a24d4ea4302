/*
 * Reads a BIFF record listing merged cell areas: a ushort count followed by 8-byte entries of
 * first row, last row, first column and last column.
 */
using Bytescout.XLS;
using Bytescout.XLS.BaseClasses;
namespace Bytescout.XLS.Records2
{
    internal class MergedCellsRecord : BiffRecord
    {
        internal MergedCellsRecord(byte[] data) : this(data, 0u)
        {
        }
        internal MergedCellsRecord(byte[] data, uint offset) : base(data, offset)
        {
        }
        public ushort CellRangesNumber
        {
            get
            {
                return ReadUInt16(0);
            }
        }
        /// <summary>
        /// The entry at index starts at 2 + 8*index, so index 1 reads offsets 10, 12, 14 and 16;
        /// index is not compared with CellRangesNumber here.
        /// </summary>
        public CellRangeAddress GetCellRange(ushort index)
        {
            ushort firstRow = ReadUInt16(2 + 8 * index);
            ushort lastRow = ReadUInt16(4 + 8 * index);
            ushort firstColumn = ReadUInt16(6 + 8 * index);
            ushort lastColumn = ReadUInt16(8 + 8 * index);
            return new Bytescout.XLS.BaseClasses.CellRangeAddress(firstRow, lastRow, firstColumn, lastColumn);
        }
    }
}
