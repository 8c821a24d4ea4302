/*
 * Interns ExtendedFormat records so that equal records share one instance, keyed by Key plus font
 * index. Once more than 200 entries have been added since the last prune, it counts how many
 * column, row and cell formats in the workbook point at each instance. It then drops entries with
 * no users and rebuilds the key dictionary, because positions have shifted.
 */
using System.Collections.Generic;
using Bytescout.XLS;

namespace FontCaching
{
    internal class FormatCache
    {
        int addCount;

        private XLSWorkBook workbook;

        protected List<ExtendedFormat> Formats = new List<ExtendedFormat>();
        protected Dictionary<string, int> FormatKeys = new Dictionary<string, int>();

        public FormatCache(XLSWorkBook book)
        {
            workbook = book;
        }

        public ExtendedFormat this[int index] { get { return Formats[index]; } }

        public ExtendedFormat Intern(ExtendedFormat format)
        {
            string key = format.Key + format.FontRecordIndex.ToString();
            // Returning the stored instance matters for pruning, because use counts are tallied on
            // the very objects the worksheets hold.
            if (FormatKeys.ContainsKey(key))
                return Formats[FormatKeys[key]];

            Formats.Add(format);
            FormatKeys.Add(key, Formats.Count - 1);

            addCount++;

            if (addCount > 200)
            {
                RemoveUnused();
                addCount = 0;
            }

            return format;
        }

        public void Reset()
        {
            Formats.Clear();
            FormatKeys.Clear();
        }

        private void RemoveUnused()
        {
            for (int i = 0; i < Formats.Count; i++)
            {
                ((ExtendedFormat)Formats[i]).UseCount = 0;
            }

            for (int j = 0; j < workbook.Worksheets.Count; j++)
            {
                for (int i = 0; i < workbook.Worksheets[j].Columns.Count; i++)
                {
                    workbook.Worksheets[j].Columns[i].formatRecord.UseCount++;
                }

                for (int i = 0; i < workbook.Worksheets[j].Rows.Count; i++)
                {
                    workbook.Worksheets[j].Rows[i].formatRecord.UseCount++;

                    for (int k = 0; k < workbook.Worksheets[j].Rows[i].cells.Count; k++)
                    {
                        workbook.Worksheets[j].Rows[i].cells[k].format.UseCount++;
                    }
                }
            }

            // Runs backwards so removals do not shift entries still to be checked. It stops at
            // index 1, so the first entry is kept even with no users.
            for (int i = Formats.Count - 1; i > 0; i--)
            {
                if (((ExtendedFormat)Formats[i]).UseCount == 0)
                    Formats.RemoveAt(i);
            }

            // Removal shifts positions, so every key is added again with its entry's new index.
            FormatKeys.Clear();
            for (int i = 0; i < Formats.Count; i++)
            {
                FormatKeys.Add(((ExtendedFormat)Formats[i]).Key + ((ExtendedFormat)Formats[i]).FontRecordIndex.ToString(), i);
            }
        }
    }
}
