/*
 * Opens spreadsheets from other programs through XLSDocument and checks names, values, formulas
 * and formats. Files come from the data folder next to this source file. Most .xls cases are
 * instead built in memory with NPOI and read from a MemoryStream. Two cases rework a written file
 * to reach layouts NPOI does not produce itself: one edits SST bytes inside the compound file
 * through POIFSFileSystem, the other turns off the default cell format's alignment flag.
 */
using System;
using System.Globalization;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using Bytescout.XLS;
using NPOI.HSSF.UserModel;
using NPOI.POIFS.FileSystem;
using Xunit;

namespace Bytescout.Tests
{
    /// <summary>
    /// Opening spreadsheets written by other programs through XLSDocument. The .xls, .xlsx and .ods
    /// in data/ were made by LibreOffice (--convert-to) from a sheet "Inscrits" (Nom/Voile, Dupont 123, Léa Müller 45.5,
    /// C2 =A2&amp;"-"&amp;B2) and a sheet "Notes"; the other .xls files are written by NPOI.
    /// </summary>
    public class ReadTests
    {
        /// <summary>
        /// CallerFilePath supplies this source file's path at build time, so the data folder is
        /// found beside the sources whatever the working directory is.
        /// </summary>
        private static string Data(string name, [CallerFilePath] string source = "")
        {
            return Path.Combine(Path.GetDirectoryName(source), "data", name);
        }

        /// <summary>
        /// Compares numbers as double whatever numeric type the reader returns. The invariant
        /// culture makes a string such as "45.5" parse the same under any culture.
        /// </summary>
        private static double Number(object value)
        {
            return Convert.ToDouble(value, CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// One set of expectations serves all three formats: LastRow is the zero-based last used
        /// row, 2 for the header plus two entries.
        /// </summary>
        [Theory]
        [InlineData("sample.xls")]
        [InlineData("sample.xlsx")]
        [InlineData("sample.ods")]
        public void Reads_a_workbook_of_another_program(string file)
        {
            XLSDocument document = new XLSDocument(Data(file));
            Assert.Equal("Inscrits", document.WorkBook.Worksheets[0].Name);
            Assert.Equal("Notes", document.WorkBook.Worksheets[1].Name);
            Worksheet sheet = document.WorkBook.Worksheets[0];
            Assert.Equal(2, sheet.LastRow);
            Assert.Equal("Léa Müller", sheet.Cell("A3").Value);
            // Cell(1, 1) is zero-based row and column, the same cell as B2.
            Assert.Equal(123, Number(sheet.Cell(1, 1).Value));
            Assert.Equal(45.5, Number(sheet.Cell("B3").Value));
            Assert.Equal("fin", document.WorkBook.Worksheets[1].Cell(0, 0).Value);
        }

        [Fact]
        public void Xls_without_dbcell_records_is_saved_again_with_its_own_cells_only()
        {
            // LibreOffice writes the cells of sample.xls with no INDEX or DBCELL records.
            MemoryStream saved = new MemoryStream();
            // Reads and saves through XLSDocument, then checks the saved bytes with NPOI as an
            // independent reader.
            new XLSDocument(Data("sample.xls")).SaveToStream(saved);

            HSSFWorkbook read = new HSSFWorkbook(new MemoryStream(saved.ToArray()));
            Assert.Equal("Nom", read.GetSheetAt(0).GetRow(0).GetCell(0).StringCellValue);
            Assert.Equal("Léa Müller", read.GetSheetAt(0).GetRow(2).GetCell(0).StringCellValue);
            Assert.Equal("fin", read.GetSheetAt(1).GetRow(0).GetCell(0).StringCellValue);
        }

        [Fact]
        public void Zip_stream_that_is_no_xlsx_is_read_again_as_ods()
        {
            // As a stream, the file has no extension to choose the format from, so the format must
            // come from the content alone.
            XLSDocument document = new XLSDocument(new MemoryStream(File.ReadAllBytes(Data("sample.ods"))));
            Assert.Equal("Inscrits", document.WorkBook.Worksheets[0].Name);
        }

        [Fact]
        public void Reads_a_csv_file_with_quoted_fields()
        {
            XLSDocument document = new XLSDocument(Data("sample.csv"));
            Worksheet sheet = document.WorkBook.Worksheets[0];
            Assert.Equal("Sheet1", sheet.Name);
            Assert.Equal(2, sheet.LastRow);
            // The expected value holds both a comma and quote characters, which the reader only
            // yields as one field if it honours quoting.
            Assert.Equal("dit \"le rapide\", skipper", sheet.Cell("C2").Value);
            Assert.Equal("Léa Müller", sheet.Cell("A3").Value);
            Assert.Equal(45.5, Number(sheet.Cell("B3").Value));
        }

        [Fact]
        public void Xls_formula_gives_the_text_of_its_string_record()
        {
            // The evaluated text result is written in a 'STRING' record after the 'FORMULA'.
            MemoryStream written = new MemoryStream();
            HSSFWorkbook npoi = new HSSFWorkbook();
            NPOI.SS.UserModel.IRow row = npoi.CreateSheet("Calcul").CreateRow(0);
            row.CreateCell(0).SetCellValue("Dupont");
            row.CreateCell(1).SetCellValue(123);
            row.CreateCell(2).SetCellFormula("A1&\"-\"&B1");
            // Evaluating before writing makes NPOI store the cached result, which is where the
            // STRING record's text comes from.
            HSSFFormulaEvaluator.EvaluateAllFormulaCells(npoi);
            npoi.Write(written);

            XLSDocument document = new XLSDocument(new MemoryStream(written.ToArray()));
            Assert.Equal("Dupont-123", document.WorkBook.Worksheets[0].Cell("C1").Value);
        }

        [Theory]
        [InlineData("Ω", 4999)] // 5000 16-bit characters (10000 bytes) overflow the 8224-byte SST record.
        [InlineData("a", 8213 + 8223 - 1)] // 8-bit: fills the SST record and the first CONTINUE, so the next string starts a second.
        public void Xls_shared_string_split_across_continue_records(string first, int more)
        {
            // Total length is first plus more characters: 5000 for "Ω", 8436 for "a".
            string longText = first + new string('w', more);
            MemoryStream written = new MemoryStream();
            HSSFWorkbook npoi = new HSSFWorkbook();
            NPOI.SS.UserModel.ISheet npoiSheet = npoi.CreateSheet("Longue");
            npoiSheet.CreateRow(0).CreateCell(0).SetCellValue(longText);
            // A short string after the long one checks that the reader resumes at the right byte
            // after the split.
            npoiSheet.CreateRow(1).CreateCell(0).SetCellValue("après");
            npoi.Write(written);

            XLSDocument document = new XLSDocument(new MemoryStream(written.ToArray()));
            Worksheet sheet = document.WorkBook.Worksheets[0];
            Assert.Equal(longText, sheet.Cell(0, 0).Value);
            Assert.Equal("après", sheet.Cell(1, 0).Value);
        }

        [Fact]
        public void Xls_formula_reference_to_another_sheet_names_that_sheet()
        {
            MemoryStream written = new MemoryStream();
            HSSFWorkbook npoi = new HSSFWorkbook();
            NPOI.SS.UserModel.ISheet calcul = npoi.CreateSheet("Calcul");
            npoi.CreateSheet("Points").CreateRow(0).CreateCell(1).SetCellValue(4);
            calcul.CreateRow(0).CreateCell(0).SetCellFormula("Points!B1*2");
            npoi.Write(written);

            XLSDocument document = new XLSDocument(new MemoryStream(written.ToArray()));
            Assert.Equal("=Points!B1*2", document.WorkBook.Worksheets[0].Cell("A1").Formula);
        }

        [Theory]
        [InlineData(false)]
        [InlineData(true)]
        public void Xls_shared_string_continued_in_the_other_character_width(bool wideHead)
        {
            // NPOI keeps one width for a whole string. The 88 bytes of characters it puts in the
            // CONTINUE record are rewritten in the other width, as a writer may choose there.
            string text = wideHead ? "Ω" + new string('a', 4106 + 44 - 1) : new string('a', 8213 + 88);
            // With wideHead, one Ω makes NPOI write the whole string 16-bit, so 4106 characters
            // fill the SST record and 44 characters (88 bytes) go to CONTINUE. Otherwise 8213
            // 8-bit characters fill it and 88 remain.
            MemoryStream written = new MemoryStream();
            HSSFWorkbook npoi = new HSSFWorkbook();
            npoi.CreateSheet("Longue").CreateRow(0).CreateCell(0).SetCellValue(text);
            npoi.Write(written);

            POIFSFileSystem fs = new POIFSFileSystem(new MemoryStream(written.ToArray()));
            byte[] stream = new byte[((DocumentEntry)fs.Root.GetEntry("Workbook")).Size];
            fs.CreateDocumentInputStream("Workbook").Read(stream, 0, stream.Length);
            // Walks the records by their 4-byte headers (id, then body length) until the SST
            // record, id 0xFC. continued is the start of the CONTINUE record that follows it.
            int sst = 0;
            while (BitConverter.ToUInt16(stream, sst) != 0xFC)
                sst += 4 + BitConverter.ToUInt16(stream, sst + 2);
            int continued = sst + 4 + BitConverter.ToUInt16(stream, sst + 2);
            // The 88 tail bytes are replaced by the same number of bytes in the other width. For
            // wideHead that is 88 one-byte 'é'; otherwise it is Ω plus 43 'é' as 44 two-byte
            // characters.
            int headLength = wideHead ? 4106 : 8213;
            string tail = wideHead ? new string('é', 88) : "Ω" + new string('é', 43);
            // The first string's character count sits at sst + 12, after the record header and the
            // two 4-byte totals. It becomes head plus the new tail length: 4106 + 88 = 4194, or
            // 8213 + 44 = 8257.
            BitConverter.GetBytes((ushort)(headLength + tail.Length)).CopyTo(stream, sst + 12);
            // The first body byte of a CONTINUE holding string characters carries the option flags
            // for the rest of the string; bit 0 set means 16-bit characters. Code page 28591 is
            // ISO-8859-1, which gives one byte per 'é'.
            stream[continued + 4] = (byte)(wideHead ? 0 : 1);
            (wideHead ? Encoding.GetEncoding(28591) : Encoding.Unicode).GetBytes(tail).CopyTo(stream, continued + 5);
            // Only the Workbook document is replaced; the rest of the compound file is written
            // back as NPOI holds it.
            fs.CreateOrUpdateDocument(new MemoryStream(stream), "Workbook");
            MemoryStream patched = new MemoryStream();
            fs.WriteFileSystem(patched);

            XLSDocument document = new XLSDocument(new MemoryStream(patched.ToArray()));
            Assert.Equal(text.Substring(0, headLength) + tail, document.WorkBook.Worksheets[0].Cell(0, 0).Value);
        }

        [Fact]
        public void Xls_summary_information_read_from_the_mini_stream()
        {
            // The property set is far below the 4096-byte cutoff, so it sits in the mini stream.
            MemoryStream written = new MemoryStream();
            HSSFWorkbook npoi = new HSSFWorkbook();
            npoi.CreateSheet("Feuille");
            npoi.CreateInformationProperties();
            npoi.SummaryInformation.Title = "Régate de printemps";
            npoi.SummaryInformation.Author = "Comité";
            npoi.Write(written);

            XLSDocument document = new XLSDocument(new MemoryStream(written.ToArray()));
            // The accented characters come back only if the strings are decoded with the right
            // encoding.
            Assert.Equal("Régate de printemps", document.WorkBook.Properties.Title);
            Assert.Equal("Comité", document.WorkBook.Properties.Author);
        }

        [Fact]
        public void Xls_cell_in_the_default_format_does_not_take_its_row_or_column_format()
        {
            MemoryStream written = new MemoryStream();
            HSSFWorkbook npoi = new HSSFWorkbook();
            NPOI.SS.UserModel.ISheet npoiSheet = npoi.CreateSheet("Feuille");
            NPOI.SS.UserModel.ICellStyle centered = npoi.CreateCellStyle();
            centered.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center;
            // Column B (index 1) gets a centered default style, and further down row 2 (index 1)
            // does too.
            npoiSheet.SetDefaultColumnStyle(1, centered);
            // Style index 15 is the workbook's default cell format. A1 in column B and A2 in row 2
            // are given it explicitly, so they must keep General alignment.
            npoiSheet.CreateRow(0).CreateCell(1).CellStyle = npoi.GetCellStyleAt(15);
            npoiSheet.CreateRow(1).RowStyle = centered;
            npoiSheet.GetRow(1).CreateCell(0).CellStyle = npoi.GetCellStyleAt(15);
            // The default cell format written by NPOI has its alignment flag cleared, so the test
            // can check that this flag does not make the cell take its row or column alignment.
            npoi.Write(written);

            Worksheet sheet = new XLSDocument(new MemoryStream(written.ToArray())).WorkBook.Worksheets[0];
            Assert.Equal(Bytescout.XLS.Constants.AlignmentHorizontal.General, sheet.Cell(0, 1).AlignmentHorizontal);
            Assert.Equal(Bytescout.XLS.Constants.AlignmentHorizontal.General, sheet.Cell(1, 0).AlignmentHorizontal);
        }
    }
}
