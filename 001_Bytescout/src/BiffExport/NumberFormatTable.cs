/*
 * Maps number format indices to format strings in two sorted tables split at 164. Indices below
 * 164 go to _formatStrings, which the constructor fills with built-in strings for 0–22 and 37–49.
 * Indices from 164 up go to CustomFormats. The SetFormat overloads route an index and string to
 * the right table, FindOrAddFormat assigns the next free custom index to an unseen string, and
 * GetFormat reads a string back by index.
 */
using System;
using System.Collections.Generic;
using Bytescout.XLS.BaseClasses;

namespace BiffExport
{
    class NumberFormatTable
    {
        /// <summary>
        /// Built-in strings keyed by index. Keys 23–36 are absent until SetFormat supplies them.
        /// </summary>
        private SortedList<ushort, string> _formatStrings = 
            new SortedList<ushort, string>();

        /// <summary>
        /// Custom strings keyed from 164 upward. SortedList keeps keys ascending, which
        /// FindOrAddFormat relies on to find the largest key.
        /// </summary>
        internal SortedList<ushort, string> CustomFormats = new SortedList<ushort, string>();

        public NumberFormatTable()
        {
            // 0	General
            _formatStrings.Add(0, "General");
            //   1	0
            _formatStrings.Add(1, "0");
            //   2	0.00
            _formatStrings.Add(2, "0.00");
            //   3	#,##0
            _formatStrings.Add(3, "#,##0");
            //   4	#,##0.00
            _formatStrings.Add(4, "#,##0.00");
            //   5	($#,##0_);($#,##0)
            _formatStrings.Add(5, "($#,##0_);($#,##0)");
            //   6	($#,##0_);[Red]($#,##0)
            _formatStrings.Add(6, "($#,##0_);[Red]($#,##0)");
            //   7	($#,##0.00_);($#,##0.00)
            _formatStrings.Add(7, "($#,##0.00_);($#,##0.00)");
            //   8	($#,##0.00_);[Red]($#,##0.00)
            _formatStrings.Add(8, "($#,##0.00_);[Red]($#,##0.00)");
            //   9	0%
            _formatStrings.Add(9, "0%");
            //  10	0.00%
            _formatStrings.Add(10, "0.00%");
            //  11	0.00E+00
            _formatStrings.Add(11, "0.00E+00");
            //  12	# ?/?
            _formatStrings.Add(12, "# ?/?");
            //  13	# ??/??
            _formatStrings.Add(13, "# ??/??");
            //  14	m/d/yy
            _formatStrings.Add(14, "m/d/yy");
            //  15	d-mmm-yy
            _formatStrings.Add(15, "d-mmm-yy");
            //  16	d-mmm
            _formatStrings.Add(16, "d-mmm");
            //  17	mmm-yy
            _formatStrings.Add(17, "mmm-yy");
            //  18	h:mm AM/PM
            _formatStrings.Add(18, "h:mm AM/PM");
            //  19	h:mm:ss AM/PM
            _formatStrings.Add(19, "h:mm:ss AM/PM");
            //  20	h:mm
            _formatStrings.Add(20, "h:mm");
            //  21	h:mm:ss
            _formatStrings.Add(21, "h:mm:ss");
            //  22	m/d/yy h:mm
            _formatStrings.Add(22, "m/d/yy h:mm");

            //  37	(#,##0_);(#,##0)
            _formatStrings.Add(37, "(#,##0_);(#,##0)");
            //  38	(#,##0_);[Red](#,##0)
            _formatStrings.Add(38, "(#,##0_);[Red](#,##0)");
            //  39	(#,##0.00_);(#,##0.00)
            _formatStrings.Add(39, "(#,##0.00_);(#,##0.00)");
            //  40	(#,##0.00_);[Red](#,##0.00)
            _formatStrings.Add(40, "(#,##0.00_);[Red](#,##0.00)");

            //  41	_(* #,##0_);_(* (#,##0);_(* "-"_);_(@_)
            _formatStrings.Add(41, "_(* #,##0_);_(* (#,##0);_(* \"-\"_);_(@_)");
            //  42	_($* #,##0_);_($* (#,##0);_($* "-"_);_(@_)
            _formatStrings.Add(42, "_($* #,##0_);_($* (#,##0);_($* \"-\"_);_(@_)");
            //  43	_(* #,##0.00_);_(* (#,##0.00);_(* "-"??_);_(@_)
            _formatStrings.Add(43, "_(* #,##0.00_);_(* (#,##0.00);_(* \"-\"??_);_(@_)");
            //  44	_($* #,##0.00_);_($* (#,##0.00);_($* "-"??_);_(@_)
            _formatStrings.Add(44, "_($* #,##0.00_);_($* (#,##0.00);_($* \"-\"??_);_(@_)");
            //  45	mm:ss
            _formatStrings.Add(45, "mm:ss");
            //  46	[h]:mm:ss
            _formatStrings.Add(46, "[h]:mm:ss");
            //  47	mm:ss.0
            _formatStrings.Add(47, "mm:ss.0");
            //  48	##0.0E+0
            _formatStrings.Add(48, "##0.0E+0");
            //  49	@
            _formatStrings.Add(49, "@");
        }

        internal void SetFormat(ushort i, string str)
        {
            // Indices below 164 replace or add a built-in entry. The SortedList indexer setter
            // overwrites an existing key, where Add would throw.
            if (i < 164)
            {
                _formatStrings[i] = str;
                return;
            }
            else
            {
                CustomFormats[i] = str;
            }
        }

        internal void SetFormat(FormatRec formatRec)
        {
            this.SetFormat(formatRec.Index, formatRec.FomatString);
        }

        internal void SetFormat(Bytescout.XLS.Records2.FormatEntry format)
        {
            this.SetFormat(format.Index, format.Format);
        }

        /// <summary>
        /// Get format index by format string
        /// </summary>
        /// <param name="format"></param>
        /// <returns>index of the format, added if not found</returns>
        public ushort FindOrAddFormat(string format)
        {
            // Only custom formats are searched, by exact string equality, so a string equal to a
            // built-in one such as "0.00" still gets a new custom index.
            int index = CustomFormats.IndexOfValue(format);

            if (index < 0)
            {
                ushort newIndex;

                if (CustomFormats.Keys.Count > 0)
                {
                    // The last key is the largest because the list is sorted. Example: keys {164,
                    // 165} give 166, and a largest key below 164 is raised to 164.
                    newIndex = CustomFormats.Keys[CustomFormats.Keys.Count - 1];
                    if (newIndex < 164) newIndex = 164;
                    else newIndex++;
                    // Steps past any taken key before adding, since SortedList.Add throws on a
                    // duplicate key.
                    while (CustomFormats.IndexOfKey(newIndex) > -1)
                    {
                        newIndex++;
                    }
                }
                else
                {
                    newIndex = 164;
                }
                CustomFormats.Add(newIndex, format);
                return newIndex;
            }
            else
            {
                // IndexOfValue gives a position in the sorted list, so the key at that position is
                // the format index.
                return CustomFormats.Keys[index];
            }
        }

        /// <summary>
        /// Gets format string from number format index
        /// </summary>
        /// <param name="index"></param>
        /// <returns>Format string</returns>
        public string GetFormat(ushort index)
        {
            // Both tables throw KeyNotFoundException for an index they do not hold, such as 30
            // before any SetFormat call, or an unassigned custom index.
            if (index < 164)
            {
                return _formatStrings[index];
            }
            else
            {
                return CustomFormats[index];
            }
        }
    }
}
