using System.Collections.Generic;
using System.IO;
using System.Text;

namespace App.Csv
{
	/// <summary>
	/// Reads a comma separated file into a workbook of one sheet, each field as the text of its
	/// cell. A field in double quotes may hold commas, line breaks and doubled quotes.
	/// </summary>
	internal class CsvReader
	{
		private readonly string text;

		public CsvReader(string fileName)
		{
			using (StreamReader reader = new StreamReader(fileName, Encoding.Default, true))
			{
				text = reader.ReadToEnd();
			}
		}

		public CsvReader(Stream stream)
		{
			StreamReader reader = new StreamReader(stream, Encoding.Default, true);
			text = reader.ReadToEnd();
		}

		public Bytescout.XLS.XLSWorkBook ReadWorkbook()
		{
			Bytescout.XLS.XLSWorkBook workbook = new Bytescout.XLS.XLSWorkBook();
			Bytescout.XLS.Worksheet sheet = workbook.Worksheets.Add("Sheet1");
			int row = 0;
			int column = 0;
			StringBuilder field = new StringBuilder();
			bool quoted = false;
			for (int i = 0; i <= text.Length; i++)
			{
				char c = i < text.Length ? text[i] : '\n';
				if (quoted && i < text.Length)
				{
					if (c != '"')
					{
						field.Append(c);
					}
					else if (i + 1 < text.Length && text[i + 1] == '"')
					{
						field.Append('"');
						i++;
					}
					else
					{
						quoted = false;
					}
				}
				else if (c == '"')
				{
					quoted = true;
				}
				else if (c == ',' || c == '\n')
				{
					// An empty field leaves its cell blank.
					if (field.Length > 0)
					{
						sheet.Cell(row, column).Value = field.ToString();
						field.Length = 0;
					}
					column++;
					if (c == '\n')
					{
						row++;
						column = 0;
					}
				}
				else if (c != '\r')
				{
					field.Append(c);
				}
			}
			return workbook;
		}
	}
}
