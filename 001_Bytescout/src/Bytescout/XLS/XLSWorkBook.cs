using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Bytescout.XLS.BaseClasses;
using Bytescout.XLS.Constants;
using Bytescout.MSCompoundFile;
using Bytescout.XLS.Records2;
using BiffExport;
using FontCaching;

namespace Bytescout.XLS
{
    /// <summary>
    /// This class encapsulates a complete workbook and all its components. 
    /// </summary>
    /// <remarks>This class is a container for the collection of worksheets and their formatting information.</remarks>
    public class XLSWorkBook
    {

        #region Public Methods

        internal ExternalRefTable externalSheetRecord;
        internal List<NameRecord> definedNameRecords;
        internal Single dpiY;
        internal UInt32 standardWidth;
        internal Double zeroDigitWidth;
        internal UInt16 fileFormatCode;
        internal List<IndexPair> pendingRecords = new List<IndexPair>();
        /// <summary>
        /// Index of the selected sheet, the active tab of the WINDOW1 record.
        /// </summary>
        internal ushort ActiveSheetIndex;
        /// <summary>
        /// Associated Sheet Collection
        /// </summary>
        private WorkSheets _workSheets;
        /// <summary>
        /// Gets the Collection of Sheets associated with this book
        /// </summary>
        public WorkSheets Worksheets
        {
            get { return _workSheets; }
        }
        /// <summary>
        /// Constructs a new Workbook in memory from which new worksheets can be created
        /// </summary>
        public XLSWorkBook()
        {
            _workSheets = new WorkSheets(this);
            // The font table and format cache each start with one default entry, so index 0 always
            // exists. DefaultFont reads fonts[0].
            fonts = new FontCaching.FontTable(this);
            fonts.GetOrAdd(new BiffFont());
            formats = new FormatCache(this);
            formats.Intern(new ExtendedFormat(default(XF_TYPE_PROT)));
            recordSet = new NumberFormatTable();
            nameRecords = new List<SupBook>();
            definedNameRecords = new List<NameRecord>();

            //--------------------calculate zero digit width----------------------------

            var ctrl = new Control();
            // A Control's Graphics supplies the screen DPI and text measurement used below.
            var gr = ctrl.CreateGraphics();

            dpiY = gr.DpiY;
            // At 96 DPI: 0.178378... x 96 = 17.12, the ceiling is 18, and 264 / 18 = 14.67, which
            // is stored as 14.
            standardWidth = (UInt32)(264.0 / Math.Ceiling(0.17837837837837836 * dpiY));

            StringFormat format = new StringFormat(StringFormat.GenericTypographic);

            // This is the pixel width of "0" in font 0, truncated to a whole number.
            // GenericTypographic keeps padding out of the measurement.
            zeroDigitWidth = Math.Truncate(gr.MeasureString("0", fonts[0].Font, 100, format).Width);
        }

        /// <summary>
        /// Gets or Sets the Default Font for the Book, changing it will effect all worksheets
        /// </summary>
        /// <remarks>The file format will save this information but it is not used by Excel.</remarks>
        public BiffFont DefaultFont
        {
            get { return fonts[0]; }
            // zeroDigitWidth depends on font 0, so it is measured again whenever the default font
            // changes.
            set
            {
                if (fonts.Count > 0)
                    fonts[0] = value;
                else
                    fonts.GetOrAdd(value);

                Graphics gr = new Control().CreateGraphics();
                StringFormat format = new StringFormat(StringFormat.GenericTypographic);

                zeroDigitWidth = Math.Truncate(gr.MeasureString("0", fonts[0].Font, 100, format).Width);
            }
        }

        #endregion

        #region RebuildFormatTables
        /// <summary>
        /// The parameters hide the fonts field, so the caller's lists are cleared and rebuilt, not
        /// the workbook's tables. Index 0 of each list is a fresh default, so default entries keep
        /// index 0. Each column, row and cell is then pointed at an index in these rebuilt lists.
        /// </summary>
        internal void RebuildFormatTables(List<BiffFont> fonts, List<ExtendedFormat> extendedFormats)
        {

            fonts.Clear();
            extendedFormats.Clear();

            fonts.Add(new BiffFont());
            extendedFormats.Add(new ExtendedFormat(0));

            //----------------- go throw the worksheets and clean up references -------------------------

            for (int i = 0; i < _workSheets.Count; i++)
            {

                // Columns formatings
                for (int y = 0; y < _workSheets[i].Columns.Count; y++)
                {
                    Column col = _workSheets[i].Columns[y];
                    col.defaultFormatIndex = RegisterFormat(fonts, extendedFormats, col.fontRecord, col.formatRecord);
                }

                // A FirstRow of -1 means the sheet has no rows.
                if (_workSheets[i].FirstRow > -1)
                    // Rows formatings
                    for (int x = _workSheets[i].FirstRow; x <= _workSheets[i].LastRow; x++)
                    {

                        Row row = _workSheets[i].Rows[x];
                        row.defaultFormatIndex = RegisterFormat(fonts, extendedFormats, row.fontRecord, row.formatRecord);

                        // Cells formatings
                        for (int y = _workSheets[i].Rows[x].colMin; y > -1 && y <= _workSheets[i].Rows[x].colMax; y++)
                        {
                            // A colMin of -1 means an empty row, which the y > -1 test skips. Null
                            // cells inside the range are also skipped.
                            Cell cell = _workSheets[i].Rows[x][y];

                            if (cell != null)
                                cell.defaultFlags = RegisterFormat(fonts, extendedFormats, cell.font, cell.format);

                        }
                    }
            }
        }

        /// <summary>
        /// Returns the index of the format whose Key matches localexf, adding the font and format
        /// when no match exists. The font is resolved first because a format matches only when its
        /// font index matches too. Two cells with equal format keys but different fonts therefore
        /// get two entries. Lookups are linear. Indexes are cast to UInt16, so each list must stay
        /// under 65536 entries.
        /// </summary>
        internal UInt16 RegisterFormat(List<BiffFont> fonts, List<ExtendedFormat> extendedFormats, BiffFont localfont, ExtendedFormat localexf)
        {

            String FontKey = localfont.Key;
            String ExtenededFormatKey = localexf.Key;

            Int32 FontIndex = -1;

            Int32 i;

            for (i = 0; i < fonts.Count; i++)
            {

                if (FontKey == fonts[i].Key)
                {
                    FontIndex = i;
                    break;
                }
            }

            if (FontIndex == -1)
            {
                fonts.Add(new BiffFont(localfont));
                FontIndex = fonts.Count - 1;

            }

            Int32 ExtenededFormatIndex = -1;

            for (Int32 k = 0; k < extendedFormats.Count; k++)
            {

                if ((extendedFormats[k].Key == ExtenededFormatKey) && (extendedFormats[k].FontRecordIndex == FontIndex))
                {

                    ExtenededFormatIndex = k;
                    break;
                }
            }

            if (ExtenededFormatIndex == -1)
            {
                ExtendedFormat xf = new ExtendedFormat(localexf);
                xf.FontRecordIndex = (UInt16)FontIndex;
                extendedFormats.Add(xf);
                ExtenededFormatIndex = extendedFormats.Count - 1;
            }

            return (UInt16)ExtenededFormatIndex;
        }
        #endregion
        /// <summary>
        /// Font Collection
        /// </summary>
        internal FontCaching.FontTable fonts;
        /// <summary>
        /// Extended format collection
        /// </summary>
        internal FormatCache formats;
        internal NumberFormatTable recordSet;
        internal List<SupBook> nameRecords;

        public MSCompoundFile.SummaryInformation Properties;

    }

}
