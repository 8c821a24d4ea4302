/*
 * Writes .xls workbooks through XLSDocument and checks the results from outside the library. Most
 * cases build a workbook in code, save it with Save, and read it back with NPOI or walk the BIFF
 * records that WorkbookStream and Records extract. Others start from a file NPOI writes, sometimes
 * rebuilt record by record, to exercise the read-then-save path. The compound file header is
 * checked directly at its fixed offsets. A saved workbook carries an extra demo sheet, which shows
 * up in sheet names and in the shared-string counts.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using Bytescout.XLS;
using Bytescout.XLS.Constants;
using NPOI.HPSF;
using NPOI.HSSF.UserModel;
using NPOI.POIFS.FileSystem;
using Xunit;

namespace Bytescout.Tests
{
    /// <summary>
    /// Writing .xls workbooks through XLSDocument, checked with NPOI as an independent reader and
    /// with the raw bytes of the compound file and of the BIFF records.
    /// </summary>
    public class WriteTests
    {
        /// <summary>
        /// ToArray copies every byte written, whatever the stream's position is after saving.
        /// </summary>
        private static byte[] Save(XLSDocument document)
        {
            MemoryStream stream = new MemoryStream();
            document.SaveToStream(stream);
            return stream.ToArray();
        }

        /// <summary>
        /// Extracts the BIFF stream with NPOI's compound file reader, so record checks do not
        /// depend on this library's own reader.
        /// </summary>
        private static byte[] WorkbookStream(byte[] file)
        {
            POIFSFileSystem fs = new POIFSFileSystem(new MemoryStream(file));
            DocumentEntry entry = (DocumentEntry)fs.Root.GetEntry("Workbook");
            byte[] data = new byte[entry.Size];
            fs.CreateDocumentInputStream("Workbook").Read(data, 0, data.Length);
            return data;
        }

        /// <summary>
        /// The records of a BIFF stream as (id, body), up to the zero padding after the last EOF.
        /// </summary>
        private static List<KeyValuePair<int, byte[]>> Records(byte[] stream)
        {
            List<KeyValuePair<int, byte[]>> records = new List<KeyValuePair<int, byte[]>>();
            // The loop stops at a zero record id, which marks the padding after the last EOF, or
            // when fewer than 4 header bytes remain. Each step moves past 4 header bytes plus the
            // body length.
            for (int p = 0; p + 4 <= stream.Length && BitConverter.ToUInt16(stream, p) != 0; )
            {
                int length = BitConverter.ToUInt16(stream, p + 2);
                records.Add(new KeyValuePair<int, byte[]>(BitConverter.ToUInt16(stream, p), stream.Skip(p + 4).Take(length).ToArray()));
                p += 4 + length;
            }
            return records;
        }

        [Fact]
        public void Written_workbook_is_read_back_by_npoi_with_values_formula_and_style()
        {
            XLSDocument document = new XLSDocument();
            Worksheet sheet = document.WorkBook.Worksheets.Add("Liste");
            sheet.Cell("A1").Value = "Nom";
            sheet.Cell("B1").Value = 12.5;
            sheet.Cell(1, 1).Value = 7;
            // A string starting with '=' given as Value is stored as a formula; NPOI reads it back
            // without the '='.
            sheet.Cell(2, 1).Value = "=B1+B2";
            sheet.Cell(0, 0).Font = new Font("Arial", 12, FontStyle.Bold);
            sheet.Cell(0, 0).AlignmentHorizontal = AlignmentHorizontal.ahCENTERED;
            sheet.Cell(0, 0).BottomBorderStyle = LineStyle.Thin;
            sheet.Rows[1].Height = 30;
            sheet.Columns[0].Width = 90;
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xls");
            try
            {
                document.SaveAs(file);
                // The document is closed before the file is opened again; finally deletes the
                // temporary file whether or not an assertion fails.
                document.Close();

                HSSFWorkbook workbook;
                using (FileStream stream = File.OpenRead(file))
                    workbook = new HSSFWorkbook(stream);
                // Saving adds a second sheet named Bytescout XLS DEMO, whose A1 starts with the
                // demo notice.
                Assert.Equal(new[] { "Liste", "Bytescout XLS DEMO" }, new[] { workbook.GetSheetName(0), workbook.GetSheetName(1) });
                var read = workbook.GetSheetAt(0);
                Assert.Equal("Nom", read.GetRow(0).GetCell(0).StringCellValue);
                Assert.Equal(12.5, read.GetRow(0).GetCell(1).NumericCellValue);
                Assert.Equal(7, read.GetRow(1).GetCell(1).NumericCellValue);
                Assert.Equal("B1+B2", read.GetRow(2).GetCell(1).CellFormula);
                var style = read.GetRow(0).GetCell(0).CellStyle;
                Assert.True(style.GetFont(workbook).IsBold);
                Assert.Equal(12, style.GetFont(workbook).FontHeightInPoints);
                Assert.Equal(NPOI.SS.UserModel.HorizontalAlignment.Center, style.Alignment);
                Assert.Equal(NPOI.SS.UserModel.BorderStyle.Thin, style.BorderBottom);
                // Height and width are only compared with the neighbouring row and column, not
                // with exact units.
                Assert.True(read.GetRow(1).HeightInPoints > read.GetRow(0).HeightInPoints);
                Assert.True(read.GetColumnWidth(0) > read.GetColumnWidth(1));
                Assert.StartsWith("MADE WITH DEMO VERSION", workbook.GetSheetAt(1).GetRow(0).GetCell(0).StringCellValue);
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void Sheet_is_saved_as_an_html_table_with_its_styles()
        {
            XLSDocument document = new XLSDocument();
            Worksheet sheet = document.WorkBook.Worksheets.Add("Liste");
            sheet.Cell("A1").Value = "<Nom & prénom>";
            sheet.Cell("B1").Value = 7;
            sheet.Cell("A2").Value = "Dupont";
            sheet.Cell(0, 0).Font = new Font("Arial", 12, FontStyle.Bold);

            MemoryStream stream = new MemoryStream();
            sheet.SaveAsHTML(stream);
            string html = Encoding.Default.GetString(stream.ToArray());

            Assert.Contains("<title>Liste</title>", html);
            // The text's '<', '&' and '>' must appear as entities inside the cell.
            Assert.Contains(">&lt;Nom &amp; prénom&gt;</td>", html);
            Assert.Contains(">7</td>", html);
            Assert.Contains(">Dupont</td>", html);
            Assert.Contains("font-weight:700", html);
            // Splitting on "<tr" counts the table rows: two, one for each used row.
            Assert.Equal(2, html.Split(new[] { "<tr" }, StringSplitOptions.None).Length - 1);
        }

        [Fact]
        public void Small_workbook_is_padded_to_4096_bytes_and_its_summary_goes_to_the_mini_stream()
        {
            XLSDocument document = new XLSDocument();
            document.WorkBook.Worksheets.Add("Liste").Cell("A1").Value = 1;
            byte[] file = Save(document);

            // The compound file signature bytes D0 CF 11 E0 A1 B1 1A E1, read as one little-endian
            // 64-bit value.
            Assert.Equal(0xE11AB1A1E011CFD0, BitConverter.ToUInt64(file, 0));
            Assert.Equal(1u, BitConverter.ToUInt32(file, 64));   // one mini FAT sector
            Assert.Equal(0u, BitConverter.ToUInt32(file, 72));   // no DIFAT
            POIFSFileSystem fs = new POIFSFileSystem(new MemoryStream(file));
            // A one-cell BIFF stream is shorter than 4096 bytes. Padding it to exactly 4096 keeps
            // it out of the mini stream, which holds only streams below that size.
            Assert.Equal(4096, ((DocumentEntry)fs.Root.GetEntry("Workbook")).Size);
            DocumentEntry summary = (DocumentEntry)fs.Root.GetEntry("\u0005SummaryInformation");
            // The summary stays below the cutoff, which is why the header counts one mini FAT
            // sector.
            Assert.True(summary.Size < 4096);
            Assert.True(PropertySetFactory.Create(fs.CreateDocumentInputStream(summary.Name)).IsSummaryInformation);
        }

        [Fact]
        public void Large_workbook_spans_fat_sectors_listed_by_the_difat()
        {
            XLSDocument document = new XLSDocument();
            Worksheet sheet = document.WorkBook.Worksheets.Add("Grand");
            // 42000 rows of 10 numbers give a stream of more than 109 FAT sectors of 128 sectors.
            for (int row = 0; row < 42000; row++)
                for (int col = 0; col < 10; col++)
                    sheet.Cell(row, col).Value = row * 10 + col;
            byte[] file = Save(document);

            // With 512-byte sectors, the header's own list of at most 109 FAT sectors maps 109 ×
            // 128 × 512 = 7,143,424 bytes. Anything larger needs at least one DIFAT sector.
            Assert.True(BitConverter.ToUInt32(file, 44) > 109);  // FAT sectors
            Assert.Equal(1u, BitConverter.ToUInt32(file, 72));   // DIFAT sectors
            var read = new HSSFWorkbook(new MemoryStream(file)).GetSheetAt(0);
            // LastRowNum is zero-based, 41999 for 42000 rows. The last cell holds 41999 × 10 + 9 =
            // 419999.
            Assert.Equal(41999, read.LastRowNum);
            Assert.Equal(419999, read.GetRow(41999).GetCell(9).NumericCellValue);
        }

        [Fact]
        public void Repeated_texts_are_stored_once_in_a_shared_string_table_continued_past_8224_bytes()
        {
            XLSDocument document = new XLSDocument();
            Worksheet sheet = document.WorkBook.Worksheets.Add("Liste");
            for (int row = 0; row < 1000; row++)
            {
                sheet.Cell(row, 0).Value = "Concurrent numéro " + row;
                sheet.Cell(row, 1).Value = "même";
            }
            byte[] file = Save(document);

            List<KeyValuePair<int, byte[]>> records = Records(WorkbookStream(file));
            // 0xFC is the SST record. Its body starts with the total number of string uses, then
            // the number of unique strings.
            int sst = records.FindIndex(r => r.Key == 0xFC);
            // 2000 labels here plus 15 equal ones on the DEMO sheet; 1000 + 1 + 1 different texts.
            Assert.Equal(2015u, BitConverter.ToUInt32(records[sst].Value, 0));
            Assert.Equal(1002u, BitConverter.ToUInt32(records[sst].Value, 4));
            // The record after SST must be CONTINUE (0x3C), since the table no longer fits one
            // record body of at most 8224 bytes.
            Assert.Equal(0x3C, records[sst + 1].Key);
            Assert.True(records[sst].Value.Length <= 8224);
            // 0xFD is LABELSST: row at offset 0, column at 2, SST index at 6. Every label in
            // column 1 ("même") must point to one and the same index.
            List<byte[]> labels = records.Where(r => r.Key == 0xFD).Select(r => r.Value).ToList();
            Assert.Single(labels.Where(l => BitConverter.ToUInt16(l, 2) == 1).Select(l => BitConverter.ToUInt32(l, 6)).Distinct());

            var read = new HSSFWorkbook(new MemoryStream(file)).GetSheetAt(0);
            Assert.Equal("Concurrent numéro 999", read.GetRow(999).GetCell(0).StringCellValue);
            Assert.Equal("même", read.GetRow(999).GetCell(1).StringCellValue);
        }

        [Fact]
        public void Read_empty_sheet_given_cells_is_saved_with_one_dimensions_record()
        {
            MemoryStream written = new MemoryStream();
            HSSFWorkbook npoi = new HSSFWorkbook();
            npoi.CreateSheet("Vide");
            npoi.Write(written);

            XLSDocument document = new XLSDocument(new MemoryStream(written.ToArray()));
            document.WorkBook.Worksheets[0].Cell(0, 0).Value = "Dupont";
            byte[] file = Save(document);

            List<KeyValuePair<int, byte[]>> records = Records(WorkbookStream(file));
            // Searching from index 1 skips the workbook globals' BOF (0x809) at index 0, so bof is
            // the first sheet's BOF. The range runs to that sheet's EOF (0x0A).
            int bof = records.FindIndex(1, r => r.Key == 0x809);
            // Exactly one DIMENSIONS record (0x200) must appear, although the sheet was read empty
            // and a cell was added afterwards.
            Assert.Single(records.GetRange(bof, records.FindIndex(bof, r => r.Key == 0x0A) - bof), r => r.Key == 0x200);
            Assert.Equal("Dupont", new HSSFWorkbook(new MemoryStream(file)).GetSheetAt(0).GetRow(0).GetCell(0).StringCellValue);
        }

        [Fact]
        public void Read_shared_formula_is_saved_as_a_formula_of_its_own()
        {
            // A1 =B1*2 and A2 =B2*2 from NPOI are turned into one shared formula, as Excel writes a
            // filled-down formula: PtgExp in each FORMULA and PtgRefN(0,+1)*2 in a SHRFMLA. INDEX and
            // DBCELL, whose positions would be stale, are left out.
            HSSFWorkbook npoi = new HSSFWorkbook();
            NPOI.SS.UserModel.ISheet npoiSheet = npoi.CreateSheet("Calcul");
            for (int row = 0; row < 2; row++)
            {
                npoiSheet.CreateRow(row).CreateCell(0).SetCellFormula("B" + (row + 1) + "*2");
                npoiSheet.GetRow(row).CreateCell(1).SetCellValue(row + 1);
            }
            HSSFFormulaEvaluator.EvaluateAllFormulaCells(npoi);
            MemoryStream written = new MemoryStream();
            npoi.Write(written);
            List<KeyValuePair<int, byte[]>> records = Records(WorkbookStream(written.ToArray())).Where(r => r.Key != 0x20B && r.Key != 0xD7).ToList();
            // Runs backwards, so that inserting a record after a FORMULA does not shift the
            // records still to be visited.
            for (int i = records.Count - 1; i >= 0; i--)
                if (records[i].Key == 0x06)
                {
                    // Keeps the first 20 bytes of each FORMULA record: cell position, format,
                    // cached value, options and the 4 bytes that follow. The token array after
                    // them is replaced.
                    byte[] body = records[i].Value.Take(20).Concat(new byte[] { 5, 0, 1, 0, 0, 0, 0 }).ToArray();
                    // Byte 14 is the low byte of the options word; bit 3 marks the formula as part
                    // of a shared formula.
                    body[14] |= 8;
                    records[i] = new KeyValuePair<int, byte[]>(6, body);
                    // Only the FORMULA of row 0 is followed by the SHRFMLA record (0x4BC).
                    if (BitConverter.ToUInt16(body, 0) == 0)
                        records.Insert(i + 1, new KeyValuePair<int, byte[]>(0x4BC, new byte[] { 0, 0, 1, 0, 0, 0, 0, 2, 9, 0, 0x4C, 0, 0, 1, 0xC0, 0x1E, 2, 0, 5 }));
                }
            // The records are joined again, each BOUNDSHEET given its sheet's new BOF position.
            MemoryStream stream = new MemoryStream();
            // sheets records where each BOUNDSHEET's 4-byte stream position sits, just past its
            // record header. bofs records every BOF, the globals' own first, hence bofs[k + 1] for
            // sheet k.
            List<int> sheets = new List<int>(), bofs = new List<int>();
            foreach (KeyValuePair<int, byte[]> r in records)
            {
                if (r.Key == 0x85)
                    sheets.Add((int)stream.Position + 4);
                if (r.Key == 0x809)
                    bofs.Add((int)stream.Position);
                // Id and length are each written as the first 2 bytes of a 4-byte little-endian
                // int.
                stream.Write(BitConverter.GetBytes(r.Key), 0, 2);
                stream.Write(BitConverter.GetBytes(r.Value.Length), 0, 2);
                stream.Write(r.Value, 0, r.Value.Length);
            }
            byte[] data = stream.ToArray();
            for (int k = 0; k < sheets.Count; k++)
                BitConverter.GetBytes(bofs[k + 1]).CopyTo(data, sheets[k]);
            // A new compound file holding only the rebuilt Workbook stream.
            POIFSFileSystem fs = new POIFSFileSystem();
            fs.CreateDocument(new MemoryStream(data), "Workbook");
            MemoryStream file = new MemoryStream();
            fs.WriteFileSystem(file);

            // Read, saved and read again by XLSDocument. Row 1's formula B2*2 with B2 = 2 gives 4.
            byte[] saved = Save(new XLSDocument(new MemoryStream(file.ToArray())));
            Assert.Equal(4.0, new XLSDocument(new MemoryStream(saved)).WorkBook.Worksheets[0].Cell(1, 0).Value);
        }

        [Fact]
        public void Read_sheet_marked_for_recalculation_is_saved_readable_with_its_row_blocks_indexed()
        {
            MemoryStream written = new MemoryStream();
            HSSFWorkbook npoi = new HSSFWorkbook();
            NPOI.SS.UserModel.ISheet npoiSheet = npoi.CreateSheet("Liste");
            npoiSheet.CreateRow(0).CreateCell(0).SetCellValue("Dupont");
            npoiSheet.ForceFormulaRecalculation = true;   // writes an UNCALCED record after BOF
            npoi.Write(written);

            byte[] file = Save(new XLSDocument(new MemoryStream(written.ToArray())));
            Assert.Equal("Dupont", new HSSFWorkbook(new MemoryStream(file)).GetSheetAt(0).GetRow(0).GetCell(0).StringCellValue);
            // Every DBCELL position in the INDEX record points at a DBCELL record.
            byte[] stream = WorkbookStream(file);
            // The INDEX body has 16 fixed bytes before its list of 4-byte DBCELL positions, each
            // counted from the start of the Workbook stream.
            byte[] index = Records(stream).First(r => r.Key == 0x20B).Value;
            for (int p = 16; p < index.Length; p += 4)
                Assert.Equal(0xD7, BitConverter.ToUInt16(stream, (int)BitConverter.ToUInt32(index, p)));
        }

        [Fact]
        public void Texts_with_the_same_hash_code_or_only_other_runs_keep_their_own_shared_string()
        {
            XLSDocument document = new XLSDocument();
            Worksheet sheet = document.WorkBook.Worksheets.Add("Liste");
            // These two names have the same String.GetHashCode under Mono.
            sheet.Cell(0, 0).Value = "Concurrent 44524";
            sheet.Cell(1, 0).Value = "Concurrent 106814";
            // ValueFormatted takes markup. Both cells read "Dupont" but bold different runs, so
            // they need two shared strings even though the text is equal.
            sheet.Cell(2, 0).ValueFormatted = "<b>Du</b>pont";
            sheet.Cell(3, 0).ValueFormatted = "Du<b>pont</b>";

            HSSFWorkbook read = new HSSFWorkbook(new MemoryStream(Save(document)));
            var rows = read.GetSheetAt(0);
            Assert.Equal("Concurrent 44524", rows.GetRow(0).GetCell(0).StringCellValue);
            Assert.Equal("Concurrent 106814", rows.GetRow(1).GetCell(0).StringCellValue);
            HSSFRichTextString first = (HSSFRichTextString)rows.GetRow(2).GetCell(0).RichStringCellValue;
            HSSFRichTextString second = (HSSFRichTextString)rows.GetRow(3).GetCell(0).RichStringCellValue;
            // The first cell is bold from character 0. The second is plain at 0 and bold from
            // index 2, the 'p'.
            Assert.True(read.GetFontAt(first.GetFontAtIndex(0)).IsBold);
            Assert.False(read.GetFontAt(second.GetFontAtIndex(0)).IsBold);
            Assert.True(read.GetFontAt(second.GetFontAtIndex(2)).IsBold);
        }

        [Fact]
        public void Formula_text_is_compiled_with_its_columns_spaces_and_function_names()
        {
            XLSDocument document = new XLSDocument();
            Worksheet sheet = document.WorkBook.Worksheets.Add("Calcul");
            sheet.Cell(0, 0).Formula = "=F1 + AA1";
            sheet.Cell(1, 0).Formula = "=mid(T1,1,2)";
            sheet.Cell(2, 0).Formula = "=CONCATENATE(\"a\",T1)";

            var read = new HSSFWorkbook(new MemoryStream(Save(document))).GetSheetAt(0);
            // The spaces are dropped and the two-letter column AA is kept. The lower-case mid must
            // have been compiled as the MID function.
            Assert.Equal("F1+AA1", read.GetRow(0).GetCell(0).CellFormula);
            Assert.Equal("MID(T1,1,2)", read.GetRow(1).GetCell(0).CellFormula);
            Assert.Equal("CONCATENATE(\"a\",T1)", read.GetRow(2).GetCell(0).CellFormula);
        }

        [Fact]
        public void Cells_reached_through_the_rows_are_saved()
        {
            XLSDocument document = new XLSDocument();
            Worksheet sheet = document.WorkBook.Worksheets.Add("Liste");
            // Rows[i][j] reaches the cell through the row collection rather than through Cell(row,
            // col).
            sheet.Rows[0][0].Value = "Nom";
            sheet.Rows[1][0].Value = "Dupont";

            var read = new HSSFWorkbook(new MemoryStream(Save(document))).GetSheetAt(0);
            Assert.Equal("Dupont", read.GetRow(1).GetCell(0).StringCellValue);
        }

        [Fact]
        public void Each_cell_type_is_written_as_its_record()
        {
            XLSDocument document = new XLSDocument();
            Worksheet sheet = document.WorkBook.Worksheets.Add("Liste");
            sheet.Cell(0, 0).Value = "texte";
            sheet.Cell(0, 1).Value = 2.5;
            sheet.Cell(0, 2).Value = true;
            sheet.Cell(0, 3).Value = "=B1*2";
            // Cells with a format but no value: the lone one at (1,0) should become BLANK (0x201),
            // and the two adjacent ones in row 2 one MULBLANK (0xBE) starting at (2,0).
            sheet.Cell(1, 0).TopBorderStyle = LineStyle.Thin;
            sheet.Cell(2, 0).TopBorderStyle = LineStyle.Thin;
            sheet.Cell(2, 1).TopBorderStyle = LineStyle.Thin;
            byte[] file = Save(document);

            List<KeyValuePair<int, byte[]>> records = Records(WorkbookStream(file));
            int bof = records.FindIndex(1, r => r.Key == 0x809);
            int eof = records.FindIndex(bof, r => r.Key == 0x0A);
            // Each cell record is shown as decimal id@row,column from its first four bytes. 253 is
            // LABELSST, 515 NUMBER, 517 BOOLERR, 6 FORMULA, 513 BLANK and 190 MULBLANK.
            var cells = records.GetRange(bof, eof - bof)
                .Where(r => new[] { 0xFD, 0x203, 0x205, 0x06, 0x201, 0xBE }.Contains(r.Key))
                .Select(r => r.Key + "@" + BitConverter.ToUInt16(r.Value, 0) + "," + BitConverter.ToUInt16(r.Value, 2));
            Assert.Equal(new[] { "253@0,0", "515@0,1", "517@0,2", "6@0,3", "513@1,0", "190@2,0" }, cells);
            // The NUMBER body holds row, column and format index (6 bytes) before the 8-byte IEEE
            // double.
            Assert.Equal(BitConverter.DoubleToInt64Bits(2.5), BitConverter.ToInt64(records.First(r => r.Key == 0x203).Value, 6));
        }

        [Fact]
        public void Rich_text_of_a_read_xls_keeps_its_bold_run_when_saved_again()
        {
            // The bold font is the workbook's fifth, stored as font index 5 since index 4 is skipped;
            // the text's own '<' and '&' must not be taken for markup, nor its 10.5 points read as
            // 105 under a culture that writes "10,5".
            MemoryStream written = new MemoryStream();
            HSSFWorkbook npoi = new HSSFWorkbook();
            NPOI.SS.UserModel.IFont bold = npoi.CreateFont();
            bold.IsBold = true;
            // FontHeight is in twentieths of a point, so 210 is 10.5 points.
            bold.FontHeight = 210;
            HSSFRichTextString text = new HSSFRichTextString("<Dupont> & Fils");
            // Characters 11 to 14, "Fils", become bold; index 10 is the space before them.
            text.ApplyFont(11, 15, bold);
            npoi.CreateSheet("Liste").CreateRow(0).CreateCell(0).SetCellValue(text);
            npoi.Write(written);

            CultureInfo culture = CultureInfo.CurrentCulture;
            byte[] file;
            try
            {
                // The culture is switched only around the save and restored in finally, so the
                // rest of the run keeps the original one.
                CultureInfo.CurrentCulture = new CultureInfo("fr-FR");
                file = Save(new XLSDocument(new MemoryStream(written.ToArray())));
            }
            finally
            {
                CultureInfo.CurrentCulture = culture;
            }
            HSSFWorkbook read = new HSSFWorkbook(new MemoryStream(file));
            HSSFRichTextString cell = (HSSFRichTextString)read.GetSheetAt(0).GetRow(0).GetCell(0).RichStringCellValue;
            Assert.Equal("<Dupont> & Fils", cell.String);
            Assert.False(read.GetFontAt(cell.GetFontAtIndex(10)).IsBold);
            Assert.True(read.GetFontAt(cell.GetFontAtIndex(11)).IsBold);
            Assert.Equal(10.5, read.GetFontAt(cell.GetFontAtIndex(11)).FontHeightInPoints);
        }

        [Fact]
        public void Column_is_inserted_before_cells_of_a_row_shorter_than_a_formatted_column()
        {
            Worksheet sheet = new XLSDocument().WorkBook.Worksheets.Add("Liste");
            sheet.Columns[3].AlignmentHorizontal = AlignmentHorizontal.ahCENTERED;
            sheet.Cell(0, 0).Value = "a";
            sheet.Cell(0, 1).Value = "b";
            sheet.Columns.Insert(1);
            Assert.Equal("b", sheet.Cell(0, 2).Value);
        }

        [Fact]
        public void Column_set_to_width_0_is_saved_as_0_not_at_the_widest()
        {
            XLSDocument document = new XLSDocument();
            Worksheet sheet = document.WorkBook.Worksheets.Add("Liste");
            sheet.Cell("A1").Value = 1;
            sheet.Columns[0].Width = 0;
            Assert.Equal(0, new HSSFWorkbook(new MemoryStream(Save(document))).GetSheetAt(0).GetColumnWidth(0));
        }

        [Fact]
        public void Column_format_reaches_the_cells_created_in_it_later()
        {
            Worksheet sheet = new XLSDocument().WorkBook.Worksheets.Add("Liste");
            sheet.Columns[1].AlignmentHorizontal = AlignmentHorizontal.ahCENTERED;
            sheet.Cell(0, 1).Value = "x";
            Assert.Equal(AlignmentHorizontal.ahCENTERED, sheet.Cell(0, 1).AlignmentHorizontal);
        }

        [Fact]
        public void Format_type_follows_the_number_format_the_cell_holds()
        {
            Worksheet sheet = new XLSDocument().WorkBook.Worksheets.Add("Liste");
            sheet.Cell(0, 0).NumberFormat = "0.00%";
            sheet.Cell(0, 1).Format = sheet.Cell(0, 0).Format;
            sheet.Cell(0, 0).Clear();
            Assert.Equal(FormatType.General, sheet.Cell(0, 0).GetFormatType);
            Assert.Equal(FormatType.Percent, sheet.Cell(0, 1).GetFormatType);
        }

        [Fact]
        public void Summary_added_to_a_file_without_one_is_found_by_name_in_the_directory_tree()
        {
            MemoryStream written = new MemoryStream();
            HSSFWorkbook npoi = new HSSFWorkbook();
            npoi.CreateSheet("Feuille");
            npoi.Write(written);
            XLSDocument document = new XLSDocument(new MemoryStream(written.ToArray()));
            document.WorkBook.Properties.Title = "Régate";
            byte[] file = Save(document);

            // Siblings order by name length, then by upper-case name; search from the root's child.
            string name = "\u0005SummaryInformation";
            // Header offset 48 holds the first directory sector. Sector n starts at (n + 1) × 512,
            // because the 512-byte header takes the first place.
            int directory = (BitConverter.ToInt32(file, 48) + 1) * 512;
            // Entry 0 is the root. Its child id at offset 76 is the top of the tree of its
            // members.
            uint sid = BitConverter.ToUInt32(file, directory + 76);
            for (int order = 1; sid != 0xFFFFFFFF && order != 0; )
            {
                int at = directory + (int)sid * 128;
                // The name length at offset 64 counts bytes including the terminating null, hence
                // the - 2.
                string here = Encoding.Unicode.GetString(file, at, BitConverter.ToUInt16(file, at + 64) - 2);
                // A longer name lies to the right; at equal length the upper-case names are
                // compared ordinally. The left sibling id is at 68 and the right one at 72.
                order = name.Length != here.Length ? name.Length - here.Length : string.CompareOrdinal(name.ToUpperInvariant(), here.ToUpperInvariant());
                if (order != 0)
                    sid = BitConverter.ToUInt32(file, at + (order < 0 ? 68 : 72));
            }
            // Reaching 0xFFFFFFFF, no entry, would mean the new summary entry cannot be found
            // through the tree.
            Assert.NotEqual(0xFFFFFFFF, sid);
            Assert.Equal("Régate", new HSSFWorkbook(new MemoryStream(file)).SummaryInformation.Title);
        }

        [Fact]
        public void New_workbook_saved_twice_keeps_the_properties_of_the_second_save()
        {
            XLSDocument document = new XLSDocument();
            document.WorkBook.Worksheets.Add("Liste").Cell("A1").Value = 1;
            document.WorkBook.Properties.Title = "Brouillon";
            // The second save must write the properties as they are at that time, not those from
            // the first save.
            Save(document);
            document.WorkBook.Properties.Title = "Résultats";
            Assert.Equal("Résultats", new HSSFWorkbook(new MemoryStream(Save(document))).SummaryInformation.Title);
        }
    }
}
