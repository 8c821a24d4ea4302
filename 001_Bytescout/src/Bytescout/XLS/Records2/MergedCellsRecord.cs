using Bytescout.XLS;
using Bytescout.XLS.BaseClasses;
namespace Bytescout.XLS.Records2
{
    /// <summary>
    /// Merged cell ranges, stored as a count followed by eight bytes per range.
    /// </summary>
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
                return xy(0);
            }
        }
        public CellRangeAddress GetCellRange(ushort index)
        {
            ushort firstRow = xy(2 + 8 * index);
            ushort lastRow = xy(4 + 8 * index);
            ushort firstColumn = xy(6 + 8 * index);
            ushort lastColumn = xy(8 + 8 * index);
            return new Bytescout.XLS.BaseClasses.CellRangeAddress(firstRow, lastRow, firstColumn, lastColumn);
        }
    }
}
