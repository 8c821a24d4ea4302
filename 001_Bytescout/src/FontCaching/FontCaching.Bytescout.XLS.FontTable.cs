using System.Collections.Generic;
namespace FontCaching
{
    /// <summary>
    /// Deduplicates fonts by Key. The list index and the dictionary value must stay in step,
    /// because cells refer to shared BiffFont instances.
    /// </summary>
    internal class FontTable
    {
        private int increment = 0;
        private Bytescout.XLS.XLSWorkBook xlsWorkBook;
        protected List<Bytescout.XLS.BiffFont> fonts = new List<Bytescout.XLS.BiffFont>();
        protected Dictionary<string, int> fontIndex = new Dictionary<string, int>();
        /// <summary>
        /// Constructs a FontTable.
        /// </summary>
        /// <param name="book">The XLSWorkBook.</param>
        public FontTable(Bytescout.XLS.XLSWorkBook book)
        {
            xlsWorkBook = book;
        }

        /// <summary>
        /// Adds a BiffFont to the list if it doesn't already exist or the existing version.
        /// </summary>
        /// <param name="font">The BiffFont to add.</param>
        /// <returns>Returns the BiffFont if added or the existing version.</returns>
        public Bytescout.XLS.BiffFont GetOrAdd(Bytescout.XLS.BiffFont font)
        {
            string Key = font.Key;
            if (fontIndex.ContainsKey(Key))
                return this.fonts[this.fontIndex[Key]];
            this.fonts.Add(font);
            this.fontIndex.Add(Key, this.fonts.Count - 1);//dictionary id == index of font in array of fonts

            increment++;
            // Every 101st new font triggers a prune of unused fonts. Adding an existing font does
            // not count toward this.
            if (increment > 100)
            {
                UpdateFontsCount();
                increment = 0;
            }
            return font;
        }
        public void Reset()
        {
            this.fonts.Clear();
            this.fontIndex.Clear();
        }
        private void UpdateFontsCount()
        {
            for (int r = 0; r < this.fonts.Count; r++)
                this.fonts[r].usageMark = 0;
            // Counts references from columns, rows and every cell in all worksheets. A font used
            // only elsewhere counts as unused here.
            for (int ws = 0; ws < this.xlsWorkBook.Worksheets.Count; ws++)
            {
                for (int c = 0; c < this.xlsWorkBook.Worksheets[ws].Columns.Count; c++)
                    this.xlsWorkBook.Worksheets[ws].Columns[c].fontRecord.usageMark++;
                for (int r = 0; r < this.xlsWorkBook.Worksheets[ws].Rows.Count; r++)
                {
                    this.xlsWorkBook.Worksheets[ws].Rows[r].fontRecord.usageMark++;
                    for (int cell = 0; cell < this.xlsWorkBook.Worksheets[ws].Rows[r].cells.Count; cell++)
                    {
                        this.xlsWorkBook.Worksheets[ws].Rows[r].cells[cell].font.usageMark++;
                    }
                }
            }

            // Stops before index 0, so the first font is kept even when unused. Cells are reset to
            // that font elsewhere.
            for (int r = this.fonts.Count - 1; r > 0; r--)
            {
                if (this.fonts[r].usageMark == 0)
                    this.fonts.RemoveAt(r);
            }

            // The index is rebuilt because removal shifted positions, and any stale key would
            // point at the wrong font.
            this.fontIndex.Clear();
            for (int r = 0; r < this.fonts.Count; r++)
            {
                this.fontIndex.Add(this.fonts[r].Key, r);
            }
        }
        /// <summary>
        /// Gets the count of items in the collection.
        /// </summary>
        public int Count
        {
            get
            {
                return this.fonts.Count;
            }
        }

        /// <summary>
        /// Gets a BiffFont by index.
        /// </summary>
        public Bytescout.XLS.BiffFont this[int i]
        {
            get
            {
                return this.fonts[i];
            }
            set
            {
                this.fonts[i] = value;
            }
        }
    }
}
