using System;

namespace BiffExport
{
    /// <summary>
    /// Pairs a 16-bit index with a count.
    /// </summary>
    class IndexPair
    {
        internal ushort Index;
        internal int Count;

        internal IndexPair(ushort index, int count)
        {
            this.Index = index;
            this.Count = count;
        }
    }
}
