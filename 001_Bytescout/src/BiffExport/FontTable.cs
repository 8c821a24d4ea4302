/*
 * Stores BiffFont records in insertion order, with a dictionary from each font's Key to its first
 * list position. GetFontIndex turns a font into the index value handed back to callers, and
 * appends a copy when the Key is new.
 */
using System.Collections.Generic;
using Bytescout.XLS;
using Bytescout.XLS.BaseClasses;

namespace BiffExport
{
    class FontTable
    {
        public FontTable()
        {
            _list = new List<BiffFont>();
            _hash = new Dictionary<string, int>();
        }

        public BiffFont this[int index]
        {
            get
            {
                return _list[index];
            }
        }

        /// <summary>
        /// Add font to list
        /// </summary>
        /// <param name="font"></param>
        public void AddFont(BiffFont font)
        {
            _list.Add(font);
            if (!_hash.ContainsKey(font.Key))
                _hash.Add(font.Key, _list.Count - 1);
        }

        /// <summary>
        /// Get font index in collection
        /// </summary>
        /// <param name="keyString"></param>
        /// <returns>index or -1 if not exists</returns>
        public int FindFontIndex(string keyString)
        {
            if (_hash.ContainsKey(keyString))
            {
                return _hash[keyString];
            }
            else
            {
                return -1;
            }
        }

        public ushort GetFontIndex(BiffFont format)
        {
            int index = FindFontIndex(format.Key);
            // Positions above 3 are raised by one, so a found font never yields 4; a font at
            // position 5 yields 6.
            if (index > 3)
            {
                index++;               
            }
            if (index == -1)
            {
                AddFont(new BiffFont(format));
                // A new font's value is the list count after the append, so the eighth font added
                // yields 8.
                index = _list.Count;
            }
            return (ushort)index;
        }

        public int Count
        {
            get
            {
                return _list.Count;
            }
        }

        
        #region Variables Declaration
        private List<BiffFont> _list;
        private Dictionary<string, int> _hash;
        #endregion

    }
}
