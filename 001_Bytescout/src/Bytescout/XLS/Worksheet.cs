/*
 * Keeps a workbook's sheets in an ordered list, gives each sheet a list of rows that grows on
 * demand, and writes one sheet out as delimited text, HTML or SpreadsheetML. WorkSheets creates
 * each Worksheet with the shared XLSWorkBook, and a sheet reads that workbook back for sheet
 * names, the active sheet index, format tables and external-reference records. Cell lookups go
 * through Worksheet.Cell or the Rows indexer, which append empty rows up to the requested index
 * and widen FirstRowIndex and LastRowIndex. Row inserts and deletes in Rows also move or trim the
 * sheet's merged ranges. The active sheet is marked by the 0x600 bits of ViewOptions.options
 * together with workBook.ActiveSheetIndex, and the Active setter updates both.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using Bytescout.XLS.BaseClasses;

using BiffExport;

namespace Bytescout.XLS
{
    /// <summary>Class for work with WorkSheet</summary>
    public class WorkSheets
    {
        /// <summary>
        /// Workbook handed to every Worksheet this collection creates; Move reads its
        /// ActiveSheetIndex.
        /// </summary>
        private XLSWorkBook fWorkBook;
        /// <summary>
        /// List position is the sheet index used by the int indexer, IndexOf, Insert, Move and
        /// Delete.
        /// </summary>
        private List<Worksheet> fSheets = new List<Worksheet>();

        /// <summary>Create new WorkSheets</summary>
        public WorkSheets(XLSWorkBook WorkBook)
        {
            fWorkBook = WorkBook;
        }

        // Получение свойств коллекции

        /// <summary>Get worksheet by index</summary>
        public Worksheet this[int index]
        {
            get
            {
                // Negative and too-large indexes both throw IndexOutOfRangeException, the
                // exception type that Worksheet.GetSheetReferencePrefix catches to produce
                // "#REF!".
                if (index >= 0 && index < fSheets.Count)
                {
                    return fSheets[index];
                }
                else
                {
                    throw new IndexOutOfRangeException(string.Format("Worksheet {0} not exist", index));
                }
            }
        }

        /// <summary>Get worksheet by name</summary>
        public Worksheet this[string Name]
        {
            get
            {
                // Returns the first sheet whose name matches exactly (ordinal, case-sensitive
                // string equality), or null when none does.
                for (int i = 0; i < fSheets.Count; i++)
                {
                    if (fSheets[i].Name == Name)
                    {
                        return fSheets[i];
                    }
                }
                return null;
            }
        }

        /// <summary>Get worksheet by name</summary>
        public Worksheet ByName(string Name)
        {
            // Gives the same result as the string indexer: the first exact name match, or null.
            int pos = -1;

            for (int i = 0; i < fSheets.Count; i++)
            {
                if (Name == fSheets[i].Name)
                {
                    pos = i;
                    break;
                }
            }

            if (pos > -1)
            {
                return fSheets[pos];
            }
            else
            {
                return null;
            }
        }

        /// <summary>Get worksheet index by name</summary>
        public ushort IndexOf(string Name)
        {
            // Unlike the string indexer and ByName, a missing name throws XLSException here
            // instead of returning null. Worksheet.Active uses this to store the active index.
            for (ushort i = 0; i < fSheets.Count; i++)
            {
                if (fSheets[i].Name == Name)
                {
                    return i;
                }
            }
            throw (new XLSException(string.Format("Worksheet \" {0} \" is not found", Name)));
        }

        // Функции для добавления новых WorkSheet'ов

        private bool IsUniqueName(string SheetName)
        {
            // Exact, case-sensitive comparison, so "Data" and "data" count as different names.
            for (int i = 0; i < fSheets.Count; i++)
            {
                if (fSheets[i].Name == SheetName)
                {
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Builds a name not yet used in this collection. With Number 0 the plain Str is tried
        /// first, and later tries are "Str (2)", "Str (3)" and so on. With a positive Number the
        /// first try is Str followed directly by the number, then "Str (Number+1)" onward. Example
        /// with Str "Untitled", Number 3 and "Untitled3" taken: the result is "Untitled (4)" if
        /// that is free.
        /// </summary>
        private string MakeUniqueSheetName(string Str, int Number)
        {
            string str;

            if (Number == 0)
            {
                str = Str;
                Number = 1;
            }
            else
            {
                str = Str + Number.ToString();
            }

            while (!IsUniqueName(str))
            {
                Number++;
                if (Number == 0)
                {
                    str = Str + Number.ToString();
                }
                else
                {
                    str = Str + " (" + Number.ToString() + ")";
                }
            }

            return str;
        }
        /// <summary>Add worksheet and return</summary>
        public Worksheet Add()
        {
            // Passing the empty string makes Add generate a name.
            return Add("");
        }
        /// <summary>Add worksheet and return</summary>
        public Worksheet Add(string Name)
        {
            // An empty name becomes "Untitled" plus Count + 1, e.g. "Untitled3" when two sheets
            // exist, moving to the bracketed form if that is taken.
            if (Name == "")
            {
                Name = MakeUniqueSheetName("Untitled", fSheets.Count + 1);
            }

            // Same 31-character limit the Name setter enforces. It is checked here because the
            // Worksheet constructor stores the name without validation.
            if (Name.Length > (31))
            {
                throw new System.Exception("Worksheet name must be <= 31 chars");
            }

            // A caller-given name that already exists is rejected rather than renamed; only
            // generated names are made unique.
            if (!IsUniqueName(Name))
            {
                throw new System.Exception("Worksheet '" + Name + "' already exists");
            }

            Worksheet Result = new Worksheet(Name, fWorkBook);

            // The first sheet gets 0x6B6, which is the constructor's 0xB6 with the 0x600 bits set,
            // so its Active getter returns true.
            if (fSheets.Count == 0)
            {
                Result.ViewOptions.options = 0x6B6;
            }

            // Appended at the end, so the new sheet's index is the previous Count.
            fSheets.Add(Result);

            return Result;
        }
        /// <summary>
        /// Takes an already built sheet and renames it on a clash instead of throwing, e.g. a
        /// second "Data" becomes "Data (2)". Both assignments below go through the Name setter, so
        /// its length check and its uniqueness check against workBook.Worksheets still apply.
        /// </summary>
        internal Worksheet AddExisting(Worksheet Sheet)
        {
            if (Sheet.Name == "")
            {
                Sheet.Name = "Untitled";
            }

            // Number 0 keeps the current name when no sheet in this collection has it.
            Sheet.Name = MakeUniqueSheetName(Sheet.Name, 0);

            // As in Add, only a sheet added to an empty collection gets the view options that
            // Active reads as active.
            if (fSheets.Count == 0)
            {
                Sheet.ViewOptions.options = 0x6B6;
            }

            fSheets.Add(Sheet);

            return Sheet;
        }

        /// <summary>Insert worksheet and return</summary>
        public Worksheet Insert(int Index, string Name)
        {
            // Name handling matches Add. The generated default still uses Count + 1 whatever Index
            // is.
            if (Name == "")
            {
                Name = MakeUniqueSheetName("Untitled", fSheets.Count + 1);
            }

            if (Name.Length > (31))
            {
                throw new System.Exception("Worksheet name must be <= 31 chars");
            }


            if (!IsUniqueName(Name))
            {
                throw new System.Exception("Worksheet '" + Name + "' already exists");
            }

            // Unlike Add, no view options are changed here, even when the list is empty.
            Worksheet Result = new Worksheet(Name, fWorkBook);

            // Index may range from 0 to Count. List.Insert throws ArgumentOutOfRangeException
            // outside that range.
            fSheets.Insert(Index, Result);

            return Result;
        }

        /// <summary>Move a worksheet</summary>
        public void Move(int SourceIndex, int DestIndex)
        {
            // DestIndex is a position in the list after the source sheet is removed. Example: A,
            // B, C with Move(0, 2) gives B, C, A.
            Worksheet x = fSheets[SourceIndex];

            fSheets.RemoveAt(SourceIndex);
            fSheets.Insert(DestIndex, x);
            // Marks whichever sheet now sits at the stored active index as Active. The setter
            // clears the flag on every sheet first and then stores that same index back, so the
            // active position stays put while the sheet at it may change. In the example above, B
            // becomes active if index 0 was active.
            fSheets[fWorkBook.ActiveSheetIndex].Active = true;
        }

        /// <summary>Delete a worksheet</summary>
        public void Delete(int Index)
        {
            // Throws ArgumentOutOfRangeException for an index outside the list.
            fSheets.RemoveAt(Index);
        }

        /// <summary>Delete a worksheet</summary>
        public void Delete(string Name)
        {
            // Removes only the first exact match; an unknown name does nothing.
            for (int i = 0; i < fSheets.Count; i++)
            {
                if (Name == fSheets[i].Name)
                {
                    fSheets.RemoveAt(i);
                    break;
                }
            }
        }
        /// <summary>Delete all worksheet</summary>
        public void DeleteAll()
        {
            fSheets.Clear();
        }
        /// <summary>Get Worksheets count</summary>
        public int Count
        {
            get { return fSheets.Count; }
        }



    }
    /// <summary>Class for work with WorkSheet</summary>
    public class Worksheet
    {
        internal int FirstRowIndex = -1;
        /// <summary>
        /// Taken from the BoundSheetRecord's StartOffset when a sheet is built from one; otherwise
        /// it stays 0.
        /// </summary>
        internal uint StreamOffset;
        /// <summary>
        /// FirstColumn reports 0 while this is still negative.
        /// </summary>
        internal int FirstColumnIndex = -1;
        /// <summary>
        /// Raised by Cell and the Rows indexer when they append a row past it.
        /// </summary>
        internal int LastRowIndex;
        internal int FirstRowOffset;
        internal int FirstVisibleRow;
        internal int FirstVisibleColumn;
        internal List<IndexPair> drawingObjects = new List<IndexPair>();

        /// <summary>Displays Worksheet options</summary>
        public Bytescout.XLS.BaseClasses.ViewOptions ViewOptions;

        /// <summary>
        /// Created in the constructor with this sheet as owner. Cell, FirstRow, LastRow and
        /// LastColumn all read row data through it.
        /// </summary>
        private Rows fRows;
        private Columns fColumns;

        internal XLSWorkBook workBook;
        /// <summary>
        /// arrayFormulaMap and tableOpMap are not set by either constructor, so they hold null
        /// until something assigns them.
        /// </summary>
        internal Dictionary<string, Bytescout.XLS.Records2.ArrayRecord> arrayFormulaMap;
        internal Dictionary<string, Bytescout.XLS.Records2.TableOpRecord> tableOpMap;
        /// <summary>
        /// Merged cell ranges, kept in step with row positions by Rows.Insert and Rows.Delete,
        /// which copy an entry out, change it and store it back.
        /// </summary>
        internal List<Bytescout.XLS.BaseClasses.CellRangeAddress> mergedRanges;


        private string fName = string.Empty;

        internal uint DefaultRowHeight = 0x108;
        /// <summary>
        /// Read and written unchanged through DefaultColumnWidth.
        /// </summary>
        internal uint DefaultColumnWidth2 = 0x800;

        /// <summary>Create new Worksheet</summary>
        public Worksheet(string sheetname, XLSWorkBook Workbook)
        {
            // The name is stored directly, not through the Name setter, so neither the length
            // check nor the uniqueness check runs. WorkSheets.Add and Insert make both checks
            // before calling this.
            fName = sheetname;
            workBook = Workbook;
            fRows = new Rows(Workbook, this);
            fColumns = new Columns(Workbook, this);

            // 0xB6 lacks the 0x600 bits, so a new sheet reports Active false until it is set or
            // WorkSheets gives it the first-sheet value.
            ViewOptions = new Bytescout.XLS.BaseClasses.ViewOptions(0xB6);

            mergedRanges = new List<Bytescout.XLS.BaseClasses.CellRangeAddress>();
        }
        internal Worksheet(Bytescout.XLS.Records2.BoundSheetRecord bsr, XLSWorkBook b)
            : this(bsr.SheetName, b)
        {
            // The chained constructor takes the name from the record's SheetName, again without
            // the setter's checks.
            StreamOffset = bsr.StartOffset;
        }
        /// <summary>WSlc (read/write) Name</summary>
        public string Name
        {
            get
            {
                return fName;
            }
            set
            {
                // Null passes the length check and is compared like any other name.
                if (value != null && value.Length > (31))
                {
                    throw new System.Exception("Worksheet name must be <= 31 chars");
                }

                // The loop does not skip this sheet, so while it is in workBook.Worksheets,
                // assigning its own current name again throws.
                for (int i = 0; i < workBook.Worksheets.Count; i++)
                {
                    if (workBook.Worksheets[i].Name == value)
                    {
                        throw new System.Exception("Worksheet '" + value + "' already exists");
                    }
                }
                fName = value;
            }
        }

        /// <summary>Get the sheet selected state</summary> 
        public bool Active
        {
            get
            {
                // True only when both 0x600 bits are set; one bit alone reads as inactive.
                return ((ViewOptions.options & 0x600) == 0x600);
            }
            set
            {
                // The flags are cleared with 0xF9FF (0x600 inverted in 16 bits) on every sheet
                // before this sheet's bits are set. In the reverse order the loop would also clear
                // this sheet.
                for (int i = 0; i < workBook.Worksheets.Count; i++)
                {
                    workBook.Worksheets[i].ViewOptions.options &= 0xF9FF;
                }

                ViewOptions.options |= (0x600);
                // IndexOf throws XLSException if this sheet's name is not in workBook.Worksheets,
                // after the flags have already changed.
                workBook.ActiveSheetIndex = workBook.Worksheets.IndexOf(fName);
            }
        }


        /// <summary>Set the number of pixels by default for sheet columns</summary> 
        public uint DefaultColumnWidth
        {
            get
            {
                // Raw stored value, returned and set with no unit conversion.
                return DefaultColumnWidth2;
            }
            set
            {
                DefaultColumnWidth2 = value;
            }
        }
        /// <summary>Get the row of the first cell containing data. </summary> 
        public int FirstRow
        {
            get
            {
                // Scans from row 0 and returns the index of the first row whose IsNotEmptySells is
                // true. It returns -1 when no row qualifies or there are no rows. The scan is
                // bounded by Rows.Count, so it never appends rows.
                for (int i = 0; i < Rows.Count; i++)
                {
                    if (fRows[i].IsNotEmptySells)
                    {
                        return i;
                    }
                }

                return -1;
            }
        }
        /// <summary>Get the row of the last cell containing data. </summary>
        public int LastRow
        {
            get
            {
                // Counts allocated rows, not rows with data. It is -1 for no rows, and reading
                // Cell(9, 0) on an empty sheet makes it 9.
                return fRows.Count - 1;
            }
        }
        /// <summary>Get the column of the first cell containing data. </summary>
        public int FirstColumn
        {
            get
            {
                // The -1 start value maps to 0.
                if (FirstColumnIndex >= 0)
                    return FirstColumnIndex;
                return 0;
            }
        }
        /// <summary>Get the column of the last cell containing data. </summary>
        public int LastColumn
        {
            get
            {
                // Largest colMax over all rows, starting from 0, so a sheet with no rows also
                // gives 0.
                int Result = 0;

                for (int i = 0; i < fRows.Count; i++)
                {
                    if (Result < fRows[i].colMax)
                    {
                        Result = fRows[i].colMax;
                    }
                }
                return Result;
            }
        }
        /// <summary>Get Rows collection</summary>
        public Rows Rows
        {
            get
            {
                return fRows;
            }
        }
        /// <summary>Get Columns collection</summary>
        public Columns Columns
        {
            get
            {
                return fColumns;
            }
        }
        /// <summary>Get cell by row, col</summary>
        public Cell Cell(int row, int col)
        {
            // A row that already exists is returned without touching FirstRowIndex or
            // LastRowIndex.
            if (row < fRows.Count)
            {
                return fRows[row][col];
            }

            // Appends just enough empty rows to reach row. With 3 rows, Cell(5, 0) appends 3,
            // making indexes 3, 4 and 5.
            fRows.AppendRows(row - fRows.Count + 1);

            // FirstRowIndex starts at -1, meaning no row has been recorded yet. It is updated only
            // when rows are appended, here or through Rows.
            if (row < FirstRowIndex || FirstRowIndex == -1)
            {
                FirstRowIndex = row;
            }
            if (row > LastRowIndex)
            {
                LastRowIndex = row;
            }

            // The row now exists, so this indexer call appends nothing.
            return fRows[row][col];
        }
        /// <summary>WSlc Get cell by row, col</summary>
        public Cell this[int row, int col]
        {
            get
            {
                return Cell(row, col);
            }
        }
        /// <summary>Get cell by reference</summary>
        public Cell Cell(string A1Ref)
        {
            BaseClasses.CellAddress CA;

            // Turns the A1-style text into a CellAddress and reuses the numeric lookup, so reading
            // a far cell grows the sheet the same way.
            CA = CellReferenceParser.ParseCell(A1Ref);
            return Cell(CA.Row, CA.Column);
        }
        /// <summary>WSlc Get cell by reference</summary>
        public Cell this[string A1Ref]
        {
            get
            {
                return Cell(A1Ref);
            }
        }
        /// <summary>Get range by row, col</summary>
        public Range Range(int row1, int col1, int row2, int col2)
        {
            // Parameters here come as row1, col1, row2, col2, but the Range constructor takes both
            // rows first and then both columns.
            Range R = new Range(row1, row2, col1, col2, this);

            return R;
        }
        /// <summary>Get range by reference</summary>
        public Range Range(string A1Ref)
        {
            int k;
            BaseClasses.CellAddress S1, S2;

            // A colon after the first character splits two corners, as in "A1:C3" (k = 2). No
            // colon makes a one-cell range. A leading colon (k = 0) reaches the
            // XLSReferenceException below.
            k = A1Ref.IndexOf(':');
            if (k > 0)
            {
                string R1 = A1Ref.Substring(0, k);
                string R2 = A1Ref.Substring(k + 1);

                S1 = CellReferenceParser.ParseCell(R1);
                S2 = CellReferenceParser.ParseCell(R2);

                // Corners are passed in the given order, with no swap when the second lies above
                // or left of the first.
                return new Range(S1.Row, S2.Row, S1.Column, S2.Column, this);
            }
            if (k == -1)
            {
                S1 = CellReferenceParser.ParseCell(A1Ref);
                return new Range(S1.Row, S1.Row, S1.Column, S1.Column, this);
            }

            throw new XLSReferenceException();
        }


        /// <summary>Return sheet name and sheet by number </summary>
        internal string GetSheetReferencePrefix(ushort LinkIndex)
        {
            // Builds the sheet prefix that goes before a cell reference. LinkIndex picks an
            // external-sheet entry, which gives a SupBook and a first and last sheet.
            StringBuilder Result = new StringBuilder();
            int Lx;
            try
            {
                // Lx is the SupBook index for LinkIndex and indexes workBook.nameRecords.
                Lx = workBook.externalSheetRecord.GetSupBookIndex(LinkIndex);

                // Internal references use this workbook's own sheet names, e.g. "Sheet1!", or
                // "Sheet1:Sheet3!" when the first index is below the last.
                if (workBook.nameRecords[Lx].SBType == Bytescout.XLS.Records2.SupBook.SupBookType.IntReferences)
                {
                    Result.Append(workBook.Worksheets[workBook.externalSheetRecord.GetFirstSheetIndex(LinkIndex)].Name);
                    if (workBook.externalSheetRecord.GetFirstSheetIndex(LinkIndex) < workBook.externalSheetRecord.GetLastSheetIndex(LinkIndex))
                    {
                        Result.Append(":");
                        Result.Append(workBook.Worksheets[workBook.externalSheetRecord.GetLastSheetIndex(LinkIndex)].Name);
                    }
                    Result.Append("!");
                }
                else if (workBook.nameRecords[Lx].SBType == Bytescout.XLS.Records2.SupBook.SupBookType.ExtReferences)
                {
                    // External references start from the SupBook's FileURL. With a backslash, "["
                    // goes after the last one and the whole prefix is quoted: "C:\dir\book.xls"
                    // with sheet "Data" gives "'C:\dir\[book.xls]Data'!". Without one, "book.xls"
                    // gives "[book.xls]Data!".
                    Result.Append(workBook.nameRecords[Lx].FileURL);
                    int k = Result.ToString().LastIndexOf('\\');
                    if (k >= 0)
                    {
                        // "[" is inserted before the leading quote, because inserting the quote
                        // first would shift the text so that k + 1 no longer follows the
                        // backslash.
                        Result.Insert(k + 1, "[");
                        Result.Insert(0, "'");
                    }
                    else
                    {
                        Result.Insert(0, "[");
                    }

                    Result.Append("]");
                    // Sheet names for external books come from the SupBook record, not from this
                    // workbook's sheets.
                    Result.Append(workBook.nameRecords[Lx].GetSheetName(workBook.externalSheetRecord.GetFirstSheetIndex(LinkIndex)));
                    if (workBook.externalSheetRecord.GetFirstSheetIndex(LinkIndex) < workBook.externalSheetRecord.GetLastSheetIndex(LinkIndex))
                    {
                        Result.Append(":");
                        Result.Append(workBook.nameRecords[Lx].GetSheetName(workBook.externalSheetRecord.GetLastSheetIndex(LinkIndex)));
                    }

                    if (k >= 0)
                    {
                        Result.Append("'");
                    }
                    Result.Append("!");
                }
            }
            catch (IndexOutOfRangeException)
            {
                // Text already built is cleared so the result is exactly "#REF!". Only
                // IndexOutOfRangeException is caught, and a SupBook of any other type gives an
                // empty string.
                Result.Remove(0, Result.Length);
                Result.Append("#REF!");
            }

            return Result.ToString();
        }
        /// <summary>
        /// Writes every row from 0 to LastRow and every column from 0 to LastColumn, so the output
        /// is a full rectangle even where cells are empty. Label cells are wrapped in double
        /// quotes; other values use their ToString text.
        /// </summary>
        private void SaveToDelimited(StreamWriter SW, string Delimiter)
        {
            for (int i = 0; i <= this.LastRow; i++)
            {
                for (int j = 0; j <= this.LastColumn; j++)
                {
                    // A cell with a null Value writes nothing, but the delimiter below still holds
                    // its column place.
                    if (this.Cell(i, j).Value != null)
                    {
                        if (Cell(i, j).Type == Bytescout.XLS.Constants.CellType.LABEL ||
                            Cell(i, j).Type == Bytescout.XLS.Constants.CellType.LABELSST)
                        {
                            SW.Write('"' + this.Cell(i, j).Value.ToString() + '"');
                        }
                        else
                        {
                            SW.Write(this.Cell(i, j).Value.ToString());
                        }
                    }
                    // The delimiter follows every cell, the last one included, so a row holding
                    // the label a and the number 1 with tabs comes out as "a", tab, 1, tab.
                    SW.Write(Delimiter);
                }
                // An empty sheet (LastRow -1) writes no lines at all.
                SW.WriteLine();
            }

        }

        /// <summary>Save the sheet to tab-delimited text file</summary>
        public void SaveAsTXT(Stream stream)
        {
            // The writer is flushed but not closed, so the caller's stream stays open and remains
            // the caller's to close.
            StreamWriter sw = new StreamWriter(stream, Encoding.Default);
            SaveToDelimited(sw, "\t");
            sw.Flush();
        }
        /// <summary>Save the sheet to tab-delimited text file</summary>
        public void SaveAsTXT(string FileName)
        {
            // The file is created or overwritten, and the finally block closes it even when
            // writing throws.
            StreamWriter sw = new StreamWriter(FileName, false, Encoding.Default);
            try
            {
                SaveToDelimited(sw, "\t");
            }
            finally
            {
                sw.Close();
            }
        }

        private void SaveAsCSV(StreamWriter SW)
        {
            // Uses ';' when the current culture writes decimals with a comma, so a value like 1,5
            // does not split into two fields; a German culture, for example, gives ';'.
            char Delimiter = ',';

            if (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator == ",")
            {
                Delimiter = ';';
            }
            for (int i = 0; i <= this.LastRow; i++)
            {
                for (int j = 0; j <= this.LastColumn; j++)
                {
                    if (this.Cell(i, j).Value != null)
                    {
                        if (this.Cell(i, j).Type == Bytescout.XLS.Constants.CellType.LABEL ||
                            this.Cell(i, j).Type == Bytescout.XLS.Constants.CellType.LABELSST)
                        {
                            // Only label cells containing a line feed, a double quote, a comma or
                            // a semicolon are quoted. Inner quotes are doubled, so He said "hi"
                            // becomes "He said ""hi""".
                            if (this.Cell(i, j).Value.ToString().IndexOfAny(new char[] { (char)10, '"', ',', ';' }) != -1)
                            {
                                SW.Write('"' + this.Cell(i, j).Value.ToString().Replace("\"", "\"\"") + '"');
                                SW.Write(Delimiter);
                                // The delimiter was just written, so continue skips the shared
                                // write below.
                                continue;
                            }
                        }
                        // Unquoted labels and all non-label values are written as plain ToString
                        // text.
                        SW.Write(this.Cell(i, j).Value.ToString());
                    }
                    SW.Write(Delimiter);
                }
                SW.WriteLine();
            }

        }

        /// <summary>Save the sheet to standart Excel comma-delimited file</summary>
        public void SaveAsCSV(Stream stream)
        {
            // Flushed, not closed, as in SaveAsTXT(Stream).
            StreamWriter sw = new StreamWriter(stream, Encoding.Default);
            SaveAsCSV(sw);
            sw.Flush();
        }
        /// <summary>Save the sheet to standart Excel comma-delimited file</summary>
        public void SaveAsCSV(string FileName)
        {
            // Overwrites the file and closes it in finally.
            StreamWriter sw = new StreamWriter(FileName, false, Encoding.Default);
            try
            {
                SaveAsCSV(sw);
            }
            finally
            {
                sw.Close();
            }
        }

        /// <summary>
        /// Escapes text for the HTML and XML output; null becomes an empty string.
        /// </summary>
        private static string EncodeMarkup(string text)
        {
            if (text == null)
            {
                return string.Empty;
            }
            // "&" is replaced first so the entities added by the later replacements are not
            // escaped again: "a<b" gives "a&lt;b", not "a&amp;lt;b".
            return text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("\"", "&quot;").Replace("'", "&#39;");
        }

        private void SaveAsHtml(StreamWriter SW)
        {
            // Filled by RebuildFormatTables. Each format's FontRecordIndex points into LeFonts.
            List<BiffFont> LeFonts = new List<BiffFont>();
            List<ExtendedFormat> LeFormats = new List<ExtendedFormat>();

            workBook.RebuildFormatTables(LeFonts, LeFormats);

            SW.WriteLine("<html>");
            SW.WriteLine("<head>");
            SW.WriteLine("<title>" + EncodeMarkup(Name) + "</title>");
            SW.WriteLine("<style>");
            SW.WriteLine("<!--table");
           
            // One CSS class per format, named "xl" plus its index in at least two digits: index 3
            // gives ".xl03", index 123 gives ".xl123". Cells and columns refer to these names
            // further down.
            for (int i = 0; i < LeFormats.Count; i++)
            {
                SW.WriteLine(".xl" + i.ToString("d2"));
                SW.WriteLine("\t{padding-top:1px;");
                SW.WriteLine("\tpadding-right:1px;");
                SW.WriteLine("\tpadding-left:1px;");
                SW.WriteLine("\tmso-ignore:padding;");
                SW.WriteLine("\tcolor:" + System.Drawing.ColorTranslator.ToHtml(LeFonts[LeFormats[i].FontRecordIndex].FontColor) + ";");
                // Formatted with the en-US culture so the decimal point is always "." in the CSS,
                // e.g. 10 becomes "10.0pt".
                SW.WriteLine("\tfont-size:" + LeFonts[LeFormats[i].FontRecordIndex].Height.ToString("F1", new System.Globalization.CultureInfo("en-US")) + "pt;");


                if (LeFonts[LeFormats[i].FontRecordIndex].Bold)
                {
                    SW.WriteLine("\tfont-weight:700;");
                }
                else
                {
                    SW.WriteLine("\tfont-weight:400;");
                }

                if (LeFonts[LeFormats[i].FontRecordIndex].Italic)
                {
                    SW.WriteLine("\tfont-style:italic;");
                }
                else
                {
                    SW.WriteLine("\tfont-style:normal;");
                }
                // Accounting underlines map to the same CSS styles as plain single and double.
                // Other underline kinds get only text-decoration:underline.
                if (LeFonts[LeFormats[i].FontRecordIndex].Underline == Bytescout.XLS.Constants.FontUnderlineStyle.None)
                {
                    SW.WriteLine("\ttext-decoration:none;");
                }
                else
                {
                    SW.WriteLine("\ttext-decoration:underline;");
                    switch (LeFonts[LeFormats[i].FontRecordIndex].Underline)
                    {
                        case Bytescout.XLS.Constants.FontUnderlineStyle.Single:
                        case Bytescout.XLS.Constants.FontUnderlineStyle.SingleAccounting:
                            SW.WriteLine("\ttext-underline-style:single;"); break;
                        case Bytescout.XLS.Constants.FontUnderlineStyle.Double:
                        case Bytescout.XLS.Constants.FontUnderlineStyle.DoubleAccounting:
                            SW.WriteLine("\ttext-underline-style:double;"); break;
                    }
                }


                SW.WriteLine("\tfont-family:" + LeFonts[LeFormats[i].FontRecordIndex].FontName + ";");
                SW.WriteLine("\tmso-generic-font-family:auto;");
                SW.WriteLine("\tmso-font-charset:0;");
                SW.WriteLine("\tmso-number-format:General;");
                SW.WriteLine("\ttext-align:general;");
                SW.WriteLine("\tvertical-align:middle;");

                // Borders строка
                Bytescout.XLS.Constants.LineStyle lsBorderStyle;
                // The values set before the switch keep both variables definitely assigned, since
                // the switch on j has no default branch.
                System.Drawing.Color LeBorderColor;

                // j runs 0 to 3 for top, right, bottom and left, in that order in both switches.
                for (int j = 0; j < 4; j++)
                {
                    lsBorderStyle = LeFormats[i].TopBorderStyle;
                    LeBorderColor = LeFormats[i].TopBorderColor;

                    switch (j)
                    {
                        case 0:
                            lsBorderStyle = LeFormats[i].TopBorderStyle;
                            LeBorderColor = LeFormats[i].TopBorderColor;
                            break;
                        case 1:
                            lsBorderStyle = LeFormats[i].RightBorderStyle;
                            LeBorderColor = LeFormats[i].RightBorderColor;
                            break;
                        case 2:
                            lsBorderStyle = LeFormats[i].BottomBorderStyle;
                            LeBorderColor = LeFormats[i].BottomBorderColor;
                            break;
                        case 3:
                            lsBorderStyle = LeFormats[i].LeftBorderStyle;
                            LeBorderColor = LeFormats[i].LeftBorderColor;
                            break;
                    }

                    // A side whose style is None writes nothing.
                    if (lsBorderStyle != Bytescout.XLS.Constants.LineStyle.None)
                    {
                        switch (j)
                        {
                            case 0:
                                SW.Write("\tborder-top:");
                                break;
                            case 1:
                                SW.Write("\tborder-right:");
                                break;
                            case 2:
                                SW.Write("\tborder-bottom:");
                                break;
                            case 3:
                                SW.Write("\tborder-left:");
                                break;
                        }

                        // Each line style maps to a CSS width and style. Any style not listed
                        // falls to ".5pt solid".
                        switch (lsBorderStyle)
                        {
                            case Bytescout.XLS.Constants.LineStyle.Dashed:
                                SW.Write(".5pt dashed ");
                                break;
                            case Bytescout.XLS.Constants.LineStyle.Dotted:
                                SW.Write(".5pt dotted ");
                                break;
                            case Bytescout.XLS.Constants.LineStyle.Double:
                                SW.Write("2.0pt double ");
                                break;
                            case Bytescout.XLS.Constants.LineStyle.Hair:
                                SW.Write(".5pt hairline ");
                                break;
                            case Bytescout.XLS.Constants.LineStyle.Medium:
                                SW.Write("1.0pt solid ");                            
                                break;
                            case Bytescout.XLS.Constants.LineStyle.MediumDashDotDotted:
                                SW.Write("1.0pt dot-dot-dash ");
                                break;
                            case Bytescout.XLS.Constants.LineStyle.MediumDashDotted:
                                SW.Write("1.0pt dot-dash ");
                                break;
                            case Bytescout.XLS.Constants.LineStyle.MediumDashed:                            
                                SW.Write("1.0pt dashed ");
                                break;
                            case Bytescout.XLS.Constants.LineStyle.SlantedMediumDashDotted:
                                SW.Write("1.0pt dot-dash-slanted ");
                                break;
                            case Bytescout.XLS.Constants.LineStyle.Thick:
                                SW.Write("1.5pt solid ");
                                break;
                            case Bytescout.XLS.Constants.LineStyle.ThinDashDotDoted:
                                SW.Write(".5pt dot-dot-dash ");
                                break;
                            case Bytescout.XLS.Constants.LineStyle.ThinDashDotted:
                                SW.Write(".5pt dot-dash ");
                                break;
                            default:
                                SW.Write(".5pt solid ");
                                break;

                        }
                        // The color is written as an HTML color through ColorTranslator and ends
                        // the declaration.
                        SW.WriteLine(System.Drawing.ColorTranslator.ToHtml(LeBorderColor) + ";");
                    }
                }
                // Patterns строка

                if (LeFormats[i].FillPattern != Bytescout.XLS.Constants.PatternStyle.None)
                {
                    // For patterned fills the background is the pattern's background color and the
                    // mso-pattern color is its foreground; for solid fills the roles are swapped.
                    // A color equal to the system window or window-text color is written as
                    // "auto".
                    if (LeFormats[i].FillPattern != Bytescout.XLS.Constants.PatternStyle.Solid)
                    {
                        if (LeFormats[i].PatternBackgroundColor == System.Drawing.SystemColors.Window)
                        {
                            SW.WriteLine("\tbackground:auto;");
                        }
                        else
                        {
                            SW.WriteLine("\tbackground:" + System.Drawing.ColorTranslator.ToHtml(LeFormats[i].PatternBackgroundColor) + ";");
                        }

                        if (LeFormats[i].PatternForeColor == System.Drawing.SystemColors.WindowText)
                        {
                            SW.Write("\tmso-pattern:auto ");
                        }
                        else
                        {
                            SW.Write("\tmso-pattern:" + System.Drawing.ColorTranslator.ToHtml(LeFormats[i].PatternForeColor) + " ");
                        }
                    }
                    else
                    {
                        SW.WriteLine("\tbackground:" + System.Drawing.ColorTranslator.ToHtml(LeFormats[i].PatternForeColor) + ";");
                        if (LeFormats[i].PatternBackgroundColor == System.Drawing.SystemColors.WindowText)
                        {
                            SW.Write("\tmso-pattern:auto ");
                        }
                        else
                        {
                            SW.Write("\tmso-pattern:" + System.Drawing.ColorTranslator.ToHtml(LeFormats[i].PatternBackgroundColor) + " ");
                        }
                    }
                    // Completes the mso-pattern line started with Write above by appending the
                    // pattern keyword. Any pattern not listed writes "none;".
                    switch (LeFormats[i].FillPattern)
                    {
                        case Bytescout.XLS.Constants.PatternStyle.Gray75:
                            SW.WriteLine("gray-75;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.Gray50:
                            SW.WriteLine("gray-50;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.Gray25:
                            SW.WriteLine("gray-25;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.Gray16:
                            SW.WriteLine("gray-125;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.Gray8:
                            SW.WriteLine("gray-0625;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.Horizontal:
                            SW.WriteLine("horz-stripe;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.Vertical:
                            SW.WriteLine("vert-stripe;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.Down:
                            SW.WriteLine("reverse-diag-stripe;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.Up:
                            SW.WriteLine("diag-stripe;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.Checked:
                            SW.WriteLine("diag-cross;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.ThickChecked:
                            SW.WriteLine("thick-diag-cross;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.LightHorizontal:
                            SW.WriteLine("thin-horz-stripe;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.LightVertical:
                            SW.WriteLine("thin-vert-stripe;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.LightDown:
                            SW.WriteLine("thin-reverse-diag-stripe;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.LightUp:
                            SW.WriteLine("thin-diag-stripe;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.Grid:
                            SW.WriteLine("thin-horz-cross;");
                            break;
                        case Bytescout.XLS.Constants.PatternStyle.SemiGray75:
                            SW.WriteLine("thin-diag-cross;");
                            break;
                        default:
                            SW.WriteLine("none;");
                            break;

                    }

                }
                else
                {
                    // With no fill, both background and pattern are left automatic.
                    SW.WriteLine("\tmso-background-source:auto;");
                    SW.WriteLine("\tmso-pattern:auto;");
                }
                // Closes this format's CSS block.
                SW.WriteLine("\twhite-space:nowrap;}");
            }

            SW.WriteLine("-->");
            SW.WriteLine("</style>");
            SW.WriteLine("</head>");
            SW.WriteLine("<body>");
            SW.WriteLine("<div align=center x:publishsource=\"Excel\">");
            // The table width is fixed text, not computed from the columns.
            SW.WriteLine("<table x:str border=0 cellpadding=0 cellspacing=0 width=859 style='border-collapse: collapse;table-layout:fixed;width:642pt'>");

            // One col element per column from 0 to LastColumn; a class is added only when the
            // column's defaultFormatIndex is above 0.
            for (int i = 0; i <= this.LastColumn; i++)
            {
                SW.Write("<col ");
                if (Columns[i].defaultFormatIndex > 0)
                {
                    SW.Write("class=xl" + Columns[i].defaultFormatIndex.ToString("d2") + " ");
                }
                SW.Write("width=" + Columns[i].Width.ToString() + " ");

                SW.Write("style='mso-width-source:userset;mso-width-alt:" + Columns[i].columnWidth.ToString());
                // Point width is floor(Width * zeroDigitWidth / 20), e.g. Width 64 with
                // zeroDigitWidth 7 gives floor(22.4) = 22.
                SW.WriteLine(";width:" + ((uint)Math.Floor((double)Columns[i].Width * workBook.zeroDigitWidth / 20)).ToString() + "pt'>");
            }

            // One table row per row from 0 to LastRow, each with every column, so the table is
            // rectangular.
            for (int i = 0; i <= this.LastRow; i++)
            {
                SW.Write("<tr  height=" + fRows[i].Height.ToString());
                // rowHeight divided by 20 gives the CSS point height, e.g. 300 becomes "15.0pt";
                // en-US keeps "." as the decimal separator.
                SW.Write(" style='height:" + (((double)fRows[i].rowHeight) / 20).ToString("F1", new System.Globalization.CultureInfo("en-US")) + "pt'>");
                // Column 0 is written apart from the rest because only its td carries the row
                // height attribute. The class number is the cell's defaultFlags in the same
                // two-digit form as the style names.
                SW.Write("<td  height=" + fRows[i].Height.ToString() + " class=xl" + this.Cell(i, 0).defaultFlags.ToString("d2"));
                // Width attributes go only on the cells of the first row.
                if (i == 0)
                {
                    SW.Write(" width=" + Columns[0].Width.ToString());
                }
                SW.Write(" style='height:" + (((double)fRows[i].rowHeight) / 20).ToString("F1", new System.Globalization.CultureInfo("en-US")) + "pt");
                if (i == 0)
                {
                    // In row 0 the index i is 0, so this uses Columns[0].
                    SW.Write(";width:" + ((uint)Math.Floor((double)Columns[i].Width * workBook.zeroDigitWidth / 20)).ToString() + "pt'>");
                }
                else
                {
                    SW.Write("'>");
                }
                // Text is escaped with EncodeMarkup; a null Value is written as a
                // non-breaking-space entity instead.
                if (this.Cell(i, 0).Value != null)
                {
                    SW.WriteLine(EncodeMarkup(this.Cell(i, 0).Value.ToString()) + "</td>");
                }
                else
                {
                    SW.WriteLine("&nbsp</td>");
                }

                for (int j = 1; j <= this.LastColumn; j++)
                {
                    SW.Write("<td  class=xl" + this.Cell(i, j).defaultFlags.ToString("d2"));
                    if (i == 0)
                    {
                        SW.Write(" width=" + Columns[0].Width.ToString());
                    }
                    if (i == 0)
                    {
                        SW.Write(" style='width:" + ((uint)Math.Floor((double)Columns[i].Width * workBook.zeroDigitWidth / 20)).ToString() + "pt'>");
                    }
                    else
                    {
                        SW.Write(">");
                    }
                    if (this.Cell(i, j).Value != null)
                    {
                        SW.WriteLine(EncodeMarkup(this.Cell(i, j).Value.ToString()) + "</td>");
                    }
                    else
                    {
                        SW.WriteLine("&nbsp</td>");
                    }
                }
                // Closed without a line break, so the next row's tr follows on the same line.
                SW.Write("</tr>");
            }

            SW.WriteLine("</table>");
            SW.WriteLine("</div>");
            SW.WriteLine("</body>");
            SW.WriteLine("</html>");
        }

        /// <summary>Save the sheet to HTML file</summary>
        public void SaveAsHTML(Stream stream)
        {
            StreamWriter sw = new StreamWriter(stream, Encoding.Default);
            SaveAsHtml(sw);
            sw.Flush();
        }
        /// <summary>Save the sheet to HTML file</summary>
        public void SaveAsHTML(string FileName)
        {
            StreamWriter sw = new StreamWriter(FileName, false, Encoding.Default);
            try
            {
                SaveAsHtml(sw);
            }
            finally
            {
                sw.Close();
            }
        }

        private void SaveAsXml(StreamWriter SW)
        {

            // Fixed header: XML declaration, a processing instruction naming Excel, namespaces,
            // document properties and one Default style. Nothing in it depends on the sheet.
            SW.Write("<?xml version=\"1.0\"?>\r\n" +
                "<?mso-application progid=\"Excel.Sheet\"?>\r\n" +
                "<Workbook xmlns=\"urn:schemas-microsoft-com:office:spreadsheet\"\r\n" +
                " xmlns:o=\"urn:schemas-microsoft-com:office:office\"\r\n" +
                " xmlns:x=\"urn:schemas-microsoft-com:office:excel\"\r\n" +
                " xmlns:ss=\"urn:schemas-microsoft-com:office:spreadsheet\"\r\n" +
                " xmlns:html=\"http://www.w3.org/TR/REC-html40\">\r\n" +
                " <DocumentProperties xmlns=\"urn:schemas-microsoft-com:office:office\">\r\n" +
				"  <Author>Bytescout.XLS</Author>\r\n" +
                " </DocumentProperties>\r\n" +
                " <ExcelWorkbook xmlns=\"urn:schemas-microsoft-com:office:excel\">\r\n" +
                " <ProtectStructure>False</ProtectStructure>\r\n" +
                " <ProtectWindows>False</ProtectWindows>\r\n" +
                " </ExcelWorkbook>\r\n" +
                " <Styles>\r\n" +
                "    <Style ss:ID=\"Default\" ss:Name=\"Normal\">\r\n" +
                "    <Alignment ss:Vertical=\"Bottom\"/>\r\n" +
                "   <Borders/>\r\n" +
                "   <Font ss:FontName=\"Arial Cyr\" x:CharSet=\"204\"/>\r\n" +
                "   <Interior/>\r\n" +
                "   <NumberFormat/>\r\n" +
                "   <Protection/>\r\n" +
                "  </Style>\r\n" +
                " </Styles>\r\n " +
				"");
            
            // One Worksheet element is written, named after this sheet with its name escaped.
            SW.WriteLine(" <Worksheet ss:Name=\"" + EncodeMarkup(Name) + "\">");
            SW.WriteLine("  <Table>");

            // Starts at FirstRow. That is -1 on a sheet with no data, and then no rows are
            // written.
            for (int i = this.FirstRow; i >= 0 && i <= this.LastRow; i++)
            {
                // ss:Index is 1-based, so row i is written as i + 1. With explicit indexes, rows
                // and cells without data can be left out.
                SW.WriteLine("  <Row ss:Index=\"" + (i + 1).ToString() + "\">");
                // A row with colMin -1 is written as an empty Row element.
                if (fRows[i].colMin > -1)
                {
                    // Only columns colMin through colMax of this row are visited. Cells with a
                    // null Value are left out, and ss:Index on the next cell covers the gap.
                    for (int j = fRows[i].colMin; j <= fRows[i].colMax; j++)
                    {
                        if (this.Cell(i, j).Value != null)
                        {
                            Type T = this.Cell(i, j).Value.GetType();
                            // Picks the Data type from the runtime type of the value. A type not
                            // listed is written as a String.
                            switch (T.ToString())
                            {
                                case "System.String":
                                    // String values are escaped before going into the Data
                                    // element.
                                    SW.Write("   <Cell ss:Index=\"" + (j + 1).ToString() + "\"><Data ss:Type=\"String\">" + EncodeMarkup(this.Cell(i, j).Value.ToString()));
                                    break;
                                case "System.Int16":
                                case "System.Int32":
                                case "System.Int64":
                                case "System.Byte":
                                case "System.Decimal":
                                case "System.Double":
                                    // Numeric values go out as their ToString text without
                                    // escaping.
                                    SW.Write("    <Cell ss:Index=\"" + (j + 1).ToString() + "\"><Data ss:Type=\"Number\">" + this.Cell(i, j).Value.ToString());
									
                                    break;
                                // DBNull is written as an empty String cell.
                                case "System.DBNull":
                                    SW.Write("    <Cell ss:Index=\"" + (j + 1).ToString() + "\"><Data ss:Type=\"String\">");
                                    break;
                                default:
                                    SW.Write("    <Cell ss:Index=\"" + (j + 1).ToString() + "\"><Data ss:Type=\"String\">" + EncodeMarkup(this.Cell(i, j).Value.ToString()));
                                    break;
                            }
                            SW.WriteLine("</Data></Cell>");
                        }
                    }
                }
                SW.WriteLine("   </Row>");
            }

            SW.WriteLine("  </Table>");
            SW.WriteLine(" </Worksheet>");
            SW.WriteLine("</Workbook>");
        }

        /// <summary>Save the sheet to MSO Excel 2003 ML file</summary>
        public void SaveAsXML(Stream stream)
        {
            // Flushed, not closed, so the caller keeps the stream.
            StreamWriter sw = new StreamWriter(stream, Encoding.UTF8);
            SaveAsXml(sw);
            sw.Flush();
        }
        /// <summary>Save the sheet to MSO Excel 2003 ML file</summary>
        public void SaveAsXML(string FileName)
        {
            // Both overloads write UTF-8, which matches the XML declaration naming no encoding.
            StreamWriter sw = new StreamWriter(FileName, false, Encoding.UTF8);
            try
            {
                SaveAsXml(sw);
            }
            finally
            {
                sw.Close();
            }
        }
    }

    /// <summary>Class for work with Row</summary>
    public class Rows
    {
        /// <summary>
        /// Position in this list is the row number. Rows are created empty, by AppendRows and
        /// Insert.
        /// </summary>
        private List<Row> fRows = new List<Row>();
        private XLSWorkBook fWorkbook;
        private Worksheet fWorksheet;

        /// <summary>
        /// Internal. The Worksheet constructor creates one per sheet with itself as owner.
        /// </summary>
        internal Rows(XLSWorkBook workbook, Worksheet worksheet)
        {
            fWorkbook = workbook;
            fWorksheet = worksheet;
        }
        /// <summary>Get row by index</summary>
        public Row this[int Index]
        {
            get
            {
                // A negative Index also takes this branch, where List throws
                // ArgumentOutOfRangeException.
                if (Index < fRows.Count)
                {
                    return fRows[Index];
                }
                else
                {
                    // Reading a row past the end grows the list: with 2 rows, reading index 4
                    // appends 3 rows.
                    AppendRows(Index - fRows.Count + 1);
                    // Recorded as used, as Worksheet.Cell does, or the writer leaves the sheet's
                    // cells out.
                    if (Index < fWorksheet.FirstRowIndex || fWorksheet.FirstRowIndex == -1)
                    {
                        fWorksheet.FirstRowIndex = Index;
                    }
                    if (Index > fWorksheet.LastRowIndex)
                    {
                        fWorksheet.LastRowIndex = Index;
                    }
                    return fRows[Index];
                }
            }
        }

        internal void AppendRows(int count)
        {
            // Zero or a negative count adds nothing.
            for (int i = 0; i < count; i++)
            {
                fRows.Add(new Row(fWorksheet));
            }
        }

        /// <summary>Insert row(s) into the sheet. This causes all rows at and below the Index row to be shifted down by RowCount rows</summary>
        public void Insert(int Index, int RowCount)
        {
            // Each new empty row is inserted at the same Index, pushing the previous new ones
            // down, so RowCount rows end up at Index to Index + RowCount - 1. Index may equal
            // Count, which appends.
            for (int i = 0; i < RowCount; i++)
            {
                fRows.Insert(Index, new Row(fWorksheet));
            }

            for (int i = 0; i < fWorksheet.mergedRanges.Count; i++)
            {
                // Merged ranges are adjusted only after the rows are inserted. A range that ends
                // above Index is untouched. A range that strictly contains Index grows by
                // RowCount. A range starting at or below Index shifts down whole. Example: merge rows 3..5,
                // Insert(4, 2) gives 3..7, and Insert(3, 2) gives 5..7.
                if (Index <= fWorksheet.mergedRanges[i].LastRow)
                {
                    if (Index > fWorksheet.mergedRanges[i].FirstRow)
                    {
                        // The entry is copied to a local, changed and stored back into the list.
                        BaseClasses.CellRangeAddress Temp = fWorksheet.mergedRanges[i];
                        Temp.LastRow += RowCount;
                        fWorksheet.mergedRanges[i] = Temp;
                    }
                    else
                    {
                        BaseClasses.CellRangeAddress Temp = fWorksheet.mergedRanges[i];
                        Temp.FirstRow += RowCount;
                        Temp.LastRow += RowCount;
                        fWorksheet.mergedRanges[i] = Temp;
                    }
                }
            }

        }
        /// <summary>Insert row into the sheet. This causes all rows at and below the Index row to be shifted down by 1 row</summary>
        public void Insert(int Index)
        {
            // Same as Insert(Index, 1), merged ranges included.
            Insert(Index, 1);
        }
        /// <summary>Delete a row(s) from the sheet</summary>
        public void Delete(int First, int Last)
        {
            // Goes from Last down to First so each RemoveAt leaves the lower indexes still to
            // visit in place. Indexes at or past Count are skipped. Example: with 5 rows,
            // Delete(3, 7) removes rows 4 and 3.
            for (int i = Last; i >= First; i--)
            {
                if (i < fRows.Count)
                {
                    fRows.RemoveAt(i);
                }
            }

            // Walks backwards so the RemoveAt below does not skip the next entry.
            for (int i = fWorksheet.mergedRanges.Count - 1; i >= 0; i--)
            {
                // Ranges that overlap the deleted span First..Last are trimmed or dropped. A range
                // lying wholly below the span moves up by the span's height.
                if (fWorksheet.mergedRanges[i].FirstRow > Last)
                {
                    BaseClasses.CellRangeAddress Temp = fWorksheet.mergedRanges[i];
                    Temp.FirstRow -= Last - First + 1;
                    Temp.LastRow -= Last - First + 1;
                    fWorksheet.mergedRanges[i] = Temp;
                }
                else if (First <= fWorksheet.mergedRanges[i].LastRow && Last >= fWorksheet.mergedRanges[i].FirstRow)
                {
                    // A range starting before First keeps its top. If it ends inside the span, its
                    // last row becomes First - 1 (range 2..5 with Delete(4, 8) gives 2..3);
                    // otherwise it shrinks by the span height (range 2..9 with Delete(4, 6) gives
                    // 2..6).
                    if (fWorksheet.mergedRanges[i].FirstRow < First)
                    {
                        BaseClasses.CellRangeAddress Temp = fWorksheet.mergedRanges[i];
                        if (fWorksheet.mergedRanges[i].LastRow < Last)
                        {
                            Temp.LastRow = Temp.LastRow - (Temp.LastRow - First + 1);
                        }
                        else
                        {
                            Temp.LastRow = Temp.LastRow - (Last - First + 1);
                        }
                        fWorksheet.mergedRanges[i] = Temp;
                    }
                    else
                    {
                        // A range starting inside the span is removed whole, even if it runs past
                        // Last: range 5..10 with Delete(4, 6) is dropped.
                        fWorksheet.mergedRanges.RemoveAt(i);
                    }

                }
            }
        }
        /// <summary>Delete a row from the sheet</summary>
        public void Delete(int Index)
        {
            // Removes one row and adjusts merged ranges the same way as the two-argument form.
            Delete(Index, Index);
        }
        /// <summary>Get Rows count</summary>
        public int Count
        {
            get { return fRows.Count; }
        }
    }

}
