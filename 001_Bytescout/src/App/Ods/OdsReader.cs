/*
 * Loads an OpenDocument spreadsheet into a Bytescout workbook. The constructor unpacks the zip
 * package into a fresh temporary folder; a stream that is not a FileStream is copied to a
 * temporary file first. ReadWorkbook parses content.xml from that folder and passes each table
 * element to ReadTable. ReadTable walks the rows through ReadRow, which walks the cells through
 * ReadCell, which writes the value into the sheet. The namespace manager built in ReadWorkbook is
 * shared by these three readers, so they can only run after it is set. Dispose, or the finalizer,
 * removes the folder and any temporary file.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using Ionic.Utils.Zip;


namespace App.Ods
{
	internal class OdsReader : IDisposable
	{
		/// <summary>
		/// Unique temporary folder that receives the unpacked package. Its name is taken from a
		/// temporary file that is deleted at once.
		/// </summary>
		private string extractDirectory;
		/// <summary>
		/// Copy of a non-file input stream. It stays null when the input was a FileStream.
		/// </summary>
		private string tempFile;
		/// <summary>
		/// Set in ReadWorkbook and used by every XPath query in the table, row and cell readers.
		/// </summary>
		private XmlNamespaceManager namespaceManager;
		private Dictionary<string, Bytescout.XLS.ExtendedFormat> styles;
		public OdsReader(System.IO.Stream stream)
		{
			// GetTempFileName creates an empty file to reserve a unique name. Deleting it frees
			// that name for the folder the entries are extracted into.
			extractDirectory = System.IO.Path.GetTempFileName();
			System.IO.File.Delete(extractDirectory);
			if (stream is System.IO.FileStream)
			{
				// The caller's stream is closed here, and the archive is reopened by its file
				// name.
				string fileName = ((System.IO.FileStream)stream).Name;
				stream.Close();
				ZipFile zipFile = ZipFile.Read(fileName);
				ExtractEntries(zipFile, extractDirectory);
			}
			else
			{
				// Reads the whole stream into memory and writes it to a temporary file so the zip
				// library can open it by path. The stream must support Length.
				byte[] array = new byte[stream.Length];
				stream.Read(array, 0, (int)stream.Length);
				tempFile = System.IO.Path.GetTempFileName();
				System.IO.FileStream tempStream = new System.IO.FileStream(tempFile, System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite);
				tempStream.Write(array, 0, (int)stream.Length);
				tempStream.Close();
				ZipFile zipFile = ZipFile.Read(tempFile);
				ExtractEntries(zipFile, extractDirectory);
			}
		}
		/// <summary>
		/// Checks every entry before extracting any, so a rejected archive writes nothing to disk.
		/// An entry named "../a.xml" resolves outside the folder and throws.
		/// </summary>
		private static void ExtractEntries(ZipFile zipFile, string directory)
		{
			// The trailing separator stops a sibling path such as the folder name plus "x" from
			// passing the prefix check below.
			string basePath = System.IO.Path.GetFullPath(directory).TrimEnd(System.IO.Path.DirectorySeparatorChar) + System.IO.Path.DirectorySeparatorChar;
			foreach (ZipEntry entry in zipFile)
			{
				string target = System.IO.Path.GetFullPath(System.IO.Path.Combine(basePath, entry.FileName));
				if (!target.StartsWith(basePath, StringComparison.OrdinalIgnoreCase))
				{
					throw new System.IO.InvalidDataException("Archive entry lies outside the extraction folder: " + entry.FileName);
				}
			}
			foreach (ZipEntry entry in zipFile)
			{
				entry.Extract(directory);
			}
		}
		public Bytescout.XLS.XLSWorkBook ReadWorkbook()
		{
			Bytescout.XLS.XLSWorkBook workbook = new Bytescout.XLS.XLSWorkBook();
			XmlDocument xmlDocument = new XmlDocument();
			// With a null resolver, the parser does not fetch external DTDs or entities referenced
			// by content.xml.
			xmlDocument.XmlResolver = null;
			// The path is joined with a backslash. This stream is closed only after all sheets
			// have been read.
			System.IO.FileStream fileStream = new System.IO.FileStream(extractDirectory + "\\content.xml", System.IO.FileMode.Open, System.IO.FileAccess.Read);
			xmlDocument.Load(fileStream);
			styles = new Dictionary<string, Bytescout.XLS.ExtendedFormat>();
			// The XPath queries in ReadTable, ReadRow and ReadCell resolve the prefixes registered
			// here, such as "table" and "text".
			namespaceManager = new XmlNamespaceManager(xmlDocument.NameTable);
			namespaceManager.AddNamespace("office", "urn:oasis:names:tc:opendocument:xmlns:office:1.0");
			namespaceManager.AddNamespace("style", "urn:oasis:names:tc:opendocument:xmlns:style:1.0");
			namespaceManager.AddNamespace("text", "urn:oasis:names:tc:opendocument:xmlns:text:1.0");
			namespaceManager.AddNamespace("table", "urn:oasis:names:tc:opendocument:xmlns:table:1.0");
			namespaceManager.AddNamespace("draw", "urn:oasis:names:tc:opendocument:xmlns:drawing:1.0");
			namespaceManager.AddNamespace("fo", "urn:oasis:names:tc:opendocument:xmlns:xsl-fo-compatible:1.0");
			namespaceManager.AddNamespace("xlink", "http://www.w3.org/1999/xlink");
			namespaceManager.AddNamespace("dc", "http://purl.org/dc/elements/1.1/");
			namespaceManager.AddNamespace("meta", "urn:oasis:names:tc:opendocument:xmlns:meta:1.0");
			namespaceManager.AddNamespace("number", "urn:oasis:names:tc:opendocument:xmlns:datastyle:1.0");
			namespaceManager.AddNamespace("svg", "urn:oasis:names:tc:opendocument:xmlns:svg-compatible:1.0");
			namespaceManager.AddNamespace("dr3d", "urn:oasis:names:tc:opendocument:xmlns:chart:1.0");
			namespaceManager.AddNamespace("math", "http://www.w3.org/1998/Math/MathML");
			namespaceManager.AddNamespace("form", "urn:oasis:names:tc:opendocument:xmlns:form:1.0");
			namespaceManager.AddNamespace("script", "urn:oasis:names:tc:opendocument:xmlns:script:1.0");
			namespaceManager.AddNamespace("ooo", "http://openoffice.org/2004/office");
			namespaceManager.AddNamespace("ooow", "http://openoffice.org/2004/writer");
			namespaceManager.AddNamespace("oooc", "http://openoffice.org/2004/calc");
			namespaceManager.AddNamespace("dom", "http://www.w3.org/2001/xml-events");
			namespaceManager.AddNamespace("xforms", "http://www.w3.org/2002/xforms");
			namespaceManager.AddNamespace("xsd", "http://www.w3.org/2001/XMLSchema");
			namespaceManager.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance");
			namespaceManager.AddNamespace("manifest", "urn:oasis:names:tc:opendocument:xmlns:manifest:1.0");
			namespaceManager.AddNamespace("chart", "urn:oasis:names:tc:opendocument:xmlns:chart:1.0");
			XmlNode stylesNode = xmlDocument["office:document-content"]["office:automatic-styles"];
			// Matches elements by qualified name, so it finds tables only where content.xml uses
			// the "table" prefix.
			XmlNodeList xmlNodeList = xmlDocument.GetElementsByTagName("table:table");
			
			foreach(XmlNode item in xmlNodeList)
			{
				// Adds the sheet under its table:name, then fills the sheet just appended, which
				// is the last one in the collection.
				workbook.Worksheets.Add(item.Attributes["table:name"].Value);
				ReadTable(item, workbook.Worksheets[workbook.Worksheets.Count - 1]);
			}

			fileStream.Close();
			return workbook;
		}
		/// <summary>
		/// Assigns zero-based row indexes in document order and expands repeats. A row with
		/// number-rows-repeated="3" met at n=2 is written to rows 2, 3 and 4, and the next row goes
		/// to 5. A repeat value that is not an integer makes int.Parse throw.
		/// </summary>
		private void ReadTable(XmlNode tableNode, Bytescout.XLS.Worksheet worksheet)
		{
			XmlNodeList xmlNodeList = tableNode.SelectNodes("child::table:table-row", namespaceManager);
			XmlAttribute xmlAttribute;
			int n = 0;
			for(int i=0; i<xmlNodeList.Count; i++)
			{
				xmlAttribute = xmlNodeList[i].Attributes["table:number-rows-repeated"];
				if(xmlAttribute == null)
				{
					ReadRow(xmlNodeList[i], n, worksheet);
					n++;
				}
				else
				{
					int num = int.Parse(xmlAttribute.Value);
					for (int j = 0; j < num; j++)
					{
						ReadRow(xmlNodeList[i], n, worksheet);
						n++;
					}
				}
			}
		}
		/// <summary>
		/// Expands repeats across columns the same way. A cell with number-columns-repeated="2" at
		/// column 0 writes the same content to columns 0 and 1.
		/// </summary>
		private void ReadRow(XmlNode rowNode, int row, Bytescout.XLS.Worksheet worksheet)
		{
			XmlNodeList xmlNodeList = rowNode.SelectNodes("child::table:table-cell", namespaceManager);
			XmlAttribute xmlAttribute;
			int n = 0;
			for (int i = 0; i < xmlNodeList.Count; i++)
			{
				xmlAttribute = xmlNodeList[i].Attributes["table:number-columns-repeated"];
				if (xmlAttribute == null)
				{
					ReadCell(xmlNodeList[i], row, n, worksheet);
					n++;
				}
				else
				{
					int num = int.Parse(xmlAttribute.Value);
					for (int j = 0; j < num; j++)
					{
						ReadCell(xmlNodeList[i], row, n, worksheet);
						n++;
					}
				}
			}
		}
		/// <summary>
		/// Writes nothing for a cell that has no type and no office:value, or for a string cell
		/// without a text:p child.
		/// </summary>
		private void ReadCell(XmlNode cellNode, int row, int column, Bytescout.XLS.Worksheet worksheet)
		{
			XmlAttribute typeAttribute = cellNode.Attributes["office:value-type"];
			XmlAttribute valueAttribute = cellNode.Attributes["office:value"];
			if (typeAttribute != null)
			{
				string type;
				XmlNode paragraph;
				switch (type=typeAttribute.Value)
				{
				case "string":
					// Only the first text:p is read, so a cell with several paragraphs keeps just
					// the first one's text.
					paragraph = cellNode.SelectSingleNode("text:p", namespaceManager);
					if (paragraph != null)
					{
						worksheet.Cell(row, column).Value = paragraph.InnerText;
						return;
					}
					break;
				default:
					if (valueAttribute == null)
					{
						// Falls back to the attribute named after the type: type "date" reads
						// office:date-value, and "boolean" reads office:boolean-value.
						valueAttribute = cellNode.Attributes["office:" + type + "-value"];
					}
					if (valueAttribute != null)
					{
						// The raw attribute string is stored as it is, not converted to a number
						// or date.
						worksheet.Cell(row, column).Value = valueAttribute.Value;
						return;
					}
					break;
				}
			}
			else if (valueAttribute != null)
			{
				worksheet.Cell(row, column).Value = valueAttribute.Value;
				return;
			}
		}

		/// <summary>
		/// Both the finalizer and Dispose check that each item exists first, so a cleanup that has
		/// already run finds nothing left to delete.
		/// </summary>
		~OdsReader()
		{
			if (System.IO.Directory.Exists(extractDirectory))
			{
				System.IO.Directory.Delete(extractDirectory, true);
			}
			if (System.IO.File.Exists(tempFile))
			{
				System.IO.File.Delete(tempFile);
			}
		}

		public void Dispose()
		{
			if (System.IO.Directory.Exists(extractDirectory))
			{
				System.IO.Directory.Delete(extractDirectory, true);
				
			}
			if (System.IO.File.Exists(tempFile))
			{
				System.IO.File.Delete(tempFile);
			}
		}
	}
}
