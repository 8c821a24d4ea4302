using System;
using System.IO;
using System.Net;
using System.Text;
using System.Drawing;
using System.Drawing.Design;

namespace Bytescout.XLS
{
    /// <summary>
    /// Save current Worksheet in HTML.   
    /// </summary>
    /// <remarks>The Class is used to save current worksheet in HTML format.
    /// You can specify your own HTMLTemplate.
    /// You can specify size of the cell (<%%CELL_WIDTH%%>, <%%CELL_HEIGHT%%>),
    /// Color of the background and text (<%%CELL_COLOR%%>, <%%CELL_FONT_COLOR%%>),
    /// font name (<%%CELL_FONT_NAME%%>)
    /// <example>
    /// This example uses the XLSDocument class to save current worksheet
    /// in HTML format.
    /// <code>
    /// class Class1
    /// {
    /// 
    ///  public static string TableHeader = @"<table border cellspacing=0 bordercolor=""#000000"" >" + 
    ///        "<tr><td><%%WORKSHEET_NAME%%></td></tr>";
    ///
    ///  public static string CellCotent =  @"<td width=""<%%CELL_WIDTH%%>"" height=""<%%CELL_HEIGHT%%>""" +
    ///        @" bgcolor=""<%%CELL_COLOR%%>""" + 
    ///        @"><font color=""<%%CELL_FONT_COLOR%%>""" + 
    ///        @"  name=""<%%CELL_FONT_NAME%%>"">";
    ///        
    ///  [STAThread]
    ///  static void Main(string[] args)
    ///  {
    ///      XLSDocument book = new XLSDocument("c:\\test.xls");
    ///      Worksheet sheet = book.Worksheet(0);
    ///
    ///      HTMLTemplate tpl = new HTMLTemplate();
    ///      tpl.TableHeader = TableHeader;
    ///      tpl.CellHeader = CellCotent;
    ///
    ///      tpl.SaveAsHTML(sheet, "c:\\test.html"); 
    ///  }
    /// }
    /// </code>
    /// </example>
    /// </remarks>
    public class HTMLTemplate
    {
		/// <summary>
		/// Placeholders are replaced with plain string Replace, so they must appear exactly as
		/// written. Every occurrence is replaced.
		/// </summary>
		internal string TableHeaderTemplate = "<table border cellspacing=0 bordercolor=\"#000000\"><tr><td><%%WORKSHEET_NAME%%></td></tr>";

        /// <summary>
        /// Table header template.
        /// </summary>
        /// <remarks>String which represent header of the table without TR/TD tags.
        /// <%%WORKSHEET_NAME%% Worksheet name attribute.
        /// </remarks>
        public string TableHeader
        {
            get { return this.TableHeaderTemplate; }
            set { this.TableHeaderTemplate = value; }
        }

		internal string TableFooter = "</table>";

		/// <summary>
		/// Filled once per non-empty cell. Width and height come from the column and row through
		/// ToString, so they follow the current culture.
		/// </summary>
		internal string CellHeaderTemplate = "<td width=\"<%%CELL_WIDTH%%>\" height=\"<%%CELL_HEIGHT%%>\" bgcolor=\"<%%CELL_COLOR%%>\">" +
                              "<font color=\"<%%CELL_FONT_COLOR%%>\" name=\"<%%CELL_FONT_NAME%%>\">";

        /// <summary>
        /// Table cell template.
        /// </summary>
        /// <remarks>String which represent cell of the table without TR/TD tags.
        /// <%%CELL_WIDTH%%> Width of the cell.
        /// <%%CELL_HEIGHT%%> Height of the cell.
        /// <%%CELL_COLOR%%> Color of the cell.
        /// <%%CELL_FONT_COLOR%%> Color of the text.
        /// <%%CELL_FONT_NAME%%> Name of the text.
        /// </remarks>
        public string CellHeader
        {
            get { return this.CellHeaderTemplate; }
            set { this.CellHeaderTemplate = value; }
        }

		internal string CellFooter = "</font></td>";

		internal string RowHeader = "<tr>";

		internal string RowFooter = "</tr>";

        /// <summary>
        /// Writes the worksheet as an HTML page to the supplied writer.
        /// </summary>
        /// <param name="sheet">Specified worksheet.</param>
        /// <param name="file">Writer receiving the HTML.</param>
		public void SaveHTML(Worksheet sheet, StreamWriter file)
        {
            file.WriteLine("<html>");
            file.WriteLine("<head>");
            // The name is encoded once and used for both the title and the header placeholder. The
            // template text itself is written without encoding.
            string sheetName = WebUtility.HtmlEncode(sheet.Name);
            file.WriteLine("<title>" + sheetName + "</title>");
            file.WriteLine("</head>");
            file.WriteLine("<body>");

            string temp = this.TableHeaderTemplate.Replace("<%%WORKSHEET_NAME%%>", sheetName);
            file.WriteLine(temp);

            string colorStr;
            // Rows and columns start at 0, not at the first used row or column, so leading empty
            // rows and columns are written too.
            for (int i = 0; i <= sheet.LastRow; i++)
            {
                file.WriteLine(RowHeader);
                for (int j = 0; j <= sheet.LastColumn; j++)
                {
                    
                    temp = this.CellHeaderTemplate.Replace("<%%CELL_WIDTH%%>", sheet.Columns[j].Width.ToString());
                    temp = temp.Replace("<%%CELL_HEIGHT%%>", sheet.Rows[i].Height.ToString());
                    colorStr = ColorTranslator.ToHtml(sheet.Cell(i, j).FillPatternForeColor);
                    temp = temp.Replace("<%%CELL_COLOR%%>", colorStr);

                    colorStr = ColorTranslator.ToHtml(sheet.Cell(i, j).FontColor);
                    temp = temp.Replace("<%%CELL_FONT_COLOR%%>", colorStr);
                    temp = temp.Replace("<%%CELL_FONT_NAME%%>", WebUtility.HtmlEncode(sheet.Cell(i, j).Font.Name));

                    // A cell with a null value gets a fixed cell in place of the template, so it
                    // carries none of the width, colour or font attributes.
                    if (sheet.Cell(i, j).Value != null)
                    {
                        file.Write(temp);
                        // Only cell values, the sheet name and the font name are HTML-encoded.
                        file.Write(WebUtility.HtmlEncode(sheet.Cell(i, j).Value.ToString()));
                        file.Write(this.CellFooter);
                    }
                    else
                    {
                        file.Write("<TH>&nbsp</TH>");
                    }
                }
                file.WriteLine();
                file.WriteLine(RowFooter);
            }
            file.WriteLine(TableFooter);
            file.WriteLine("</body>");
            file.WriteLine("</html>");
        }
        /// <summary>
        /// Save current worksheet in HTML format.
        /// </summary>
        /// <param name="sheet">Specified worksheet.</param>
        /// <param name="stream">Writeable stream.</param>
        public void SaveAsHTML(Worksheet sheet, Stream stream)
        {
            // The writer is flushed but not closed, so the caller's stream stays open.
            // Encoding.Default is the system ANSI code page, and no charset is written into the
            // page.
            StreamWriter file = new StreamWriter(stream, Encoding.Default);
            SaveHTML(sheet, file);
            file.Flush();
        }
        /// <summary>
        /// Save current worksheet in HTML format.
        /// </summary>
        /// <param name="sheet">Specified worksheet.</param>
        /// <param name="FileName">File name.</param>
        public void SaveAsHTML(Worksheet sheet, String FileName)
        {
            // An existing file is overwritten. The writer is closed even when writing fails.
            StreamWriter file = new StreamWriter(FileName, false, Encoding.Default);

            try
            {
                SaveHTML(sheet, file);
            }
            finally
            {
                file.Close();
            }
        }
    }
}
