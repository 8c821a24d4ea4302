/*
 * Keeps ExtendedFormat records in order, with a dictionary from a lookup key to each record's list
 * position. GetOrAddIndex uses it to reuse an equal record or to append a copy. The key is the
 * record's Key text followed by its font index, because Key starts at byte 6 and leaves out the
 * font index in bytes 4–5.
 */
using System.Collections.Generic;
using Bytescout.XLS;


namespace BiffExport
{
    class ExtendedFormatTable
    {
        public ExtendedFormatTable()
        {
            _list = new List<ExtendedFormat>();
            _hash = new Dictionary<string, int>();
        }

        public ExtendedFormat this[int index]
        {
            get
            {
                return _list[index];
            }
        }

        /// <summary>
        /// Add format to list
        /// </summary>
        public void AddFormat(ExtendedFormat font)
        {
            // The record is always appended. On a duplicate key the dictionary keeps the first
            // position, so lookups return the earlier entry.
            _list.Add(font);
            string key = font.Key + font.FontRecordIndex.ToString();
            if (!_hash.ContainsKey(key))
                _hash.Add(key, _list.Count - 1);
        }

        /// <summary>
        /// Get format index in collection
        /// </summary>
        /// <param name="keyString"></param>
        /// <returns>index or -1 if not exists</returns>
        private int FindFormatIndex(string keyString)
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

        public int GetOrAddIndex(ExtendedFormat element, ushort fontIndex)
        {
            int xfIndex = this.FindFormatIndex(element.Key + fontIndex.ToString());
            if (xfIndex == -1)
            {
                // The copy takes fontIndex as its font and keeps element's own number format
                // index, so its key matches the one just searched.
                AddFormat(new ExtendedFormat(element, fontIndex, element.NumberFormatIndex));
                xfIndex = (ushort)(_list.Count - 1);
            }
            return (ushort)xfIndex;
        }

        public int Count
        {
            get
            {
                return _list.Count;
            }
        }

        private List<ExtendedFormat> _list;
        private Dictionary<string, int> _hash;
    }
}
