/*
 * Reads a BIFF record stream held in a compound-file entry into a workbook object, and writes a
 * workbook object back out as BIFF records. Reading calls ReadGlobals first, which fills the font,
 * XF and shared-string tables, the rich-text converter and the sheet list with each sheet's stream
 * offset. ReadWorksheet then walks each sheet's records and passes cells to ReadCell and
 * ApplyFormat. Writing runs PrepareFormats, CollectStrings and the Write helpers into the
 * RecordBuffer. When a stream was loaded, it also copies unchanged byte ranges of that stream,
 * located through the (ID, offset) pairs that ReadGlobals logged. The fonts, formats, stringTable
 * and richTextConverter fields carry state between these steps, so the order of calls matters.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Text;

using CompoundFile;
using FormulaTokens;
using Bytescout.XLS.Records2;
using FormulaErrors;

namespace BiffExport
{
	internal class WorkbookBuilder : CompoundEntry
	{
		public WorkbookBuilder()
			: base()
		{
			// This constructor sets up only the output buffer. cachedData, sharedFormulas and the
			// read tables stay unset until a read or a write creates them.
			writer = new RecordBuffer();
		}

		public WorkbookBuilder(Stream FileStream, SectorTable FAT, uint SectorSize, uint StartSector)
			: base(FileStream, FAT, SectorSize, StartSector)
		{
			writer = new RecordBuffer();

			// The readable size is the length of the bytes the base class loaded for this entry.
			// Seek, ReadRecord and ReadRecordAt all check against it.
			this.streamSize = this.cachedData.Length;
			this.position = 0;

			this.sharedFormulas = new Dictionary<string, byte[]>();
		}

		#region Data Members

		/// <summary>
		/// Replaced by Unicode once ReadGlobals accepts the BOF record. It is then handed to
		/// BOUNDSHEET and FORMULA records so they decode their text with it.
		/// </summary>
		private Encoding encoding = Encoding.Default;

		/// <summary>
		/// Текущая позиция в потоке
		/// </summary>
		private uint position;

		/// <summary>
		/// Общий размер потока
		/// </summary>
		private int streamSize;

		/// <summary>
		/// Collects the output stream of WriteWorkbook. NewSize reports its current length, and
		/// sheet offsets are computed from that length.
		/// </summary>
		internal RecordBuffer writer;

		/// <summary>
		/// The SST record read in ReadGlobals, with its CONTINUE blocks attached. LABELSST cells
		/// index into it.
		/// </summary>
		private SharedStringTable sharedStrings;

		/// <summary>
		/// Unique strings for writing, keyed by SharedStringEntry.Key and sorted ordinally. Entries
		/// are in key order, not in the order cells were visited.
		/// </summary>
		private SortedList<string, SharedStringEntry> stringTable;

		/// <summary>
		/// Font table taken from the loaded file, or built by PrepareFormats. Font indices in XF
		/// records refer to its positions.
		/// </summary>
		internal FontTable fonts;

		/// <summary>
		/// XF table in file order. A cell's XF index is a position in this table, so WriteFormats
		/// must emit it in the same order.
		/// </summary>
		internal ExtendedFormatTable formats;

		/// <summary>
		/// Rebuilt from the current fonts both after reading and in CollectStrings. It converts
		/// between formatting runs and HTML-like formatted text.
		/// </summary>
		private HtmlRichTextConverter richTextConverter;

		/// <summary>
		/// Maps "row,col" of a shared formula's anchor cell to the SHRFMLA token bytes. It is reset
		/// for every sheet because anchors are only valid within one sheet.
		/// </summary>
		private Dictionary<string, byte[]> sharedFormulas;

		#endregion

		#region Properties

		/// <summary>
		/// Общий размер потока
		/// </summary>
		public int Size
		{
			// Size of the loaded stream, not of the one being written.
			get { return this.streamSize; }
		}

		public int NewSize
		{
			get
			{
				// Bytes appended to the output buffer so far.
				return writer.DataSize;
			}
		}


		/// <summary>
		/// Текущая позиция в потоке
		/// </summary>
		public uint Position
		{
			get { return this.position; }
		}


		#endregion

		#region Methods

		/// <summary>
		/// Устанавливает текущую позицию в потоке
		/// </summary>
		public void Seek(uint offset, SeekOrigin origin)
		{
			// Positions are byte offsets into cachedData. Only the range check against streamSize
			// below is enforced.
			switch (origin)
			{
				case SeekOrigin.Begin:
					this.position = offset;
					break;
				case SeekOrigin.Current:
					this.position += offset;
					break;
				case SeekOrigin.End:
					// End counts back from streamSize. For example, with streamSize 1000 and
					// offset 20, the position becomes 980.
					this.position = (uint)this.streamSize - offset;
					break;
			}

			if (position < 0)
			{
				throw new IndexOutOfRangeException("Oops! Moving before stream start");
			}
			if (position > streamSize)
			{
				throw new IndexOutOfRangeException("Oops! Moving after stream end");
			}
		}

		/// <summary>
		/// Возвращает следующую запись
		/// </summary>
		[MethodImpl(MethodImplOptions.Synchronized)]
        public BiffRecord ReadRecord()
		{
			// The record is parsed at the current position and the position then advances by its
			// full size, header included. The Synchronized attribute locks on this instance, so
			// concurrent readers cannot interleave position updates.
			BiffRecord record = BiffRecord.Create(this.cachedData, this.position);

			// If the record runs past streamSize, null is returned. The position has still moved,
			// and the read loops treat null as the end of the stream.
			this.position += (uint)record.Size;
			if (position > streamSize)
			{
				return null;
			}

			return record;
		}

		/// <summary>
		/// Возвращает запись по смещению
		/// </summary>
		public BiffRecord ReadRecordAt(int offset)
		{
			// Unlike ReadRecord, this leaves position untouched. Random access by offset therefore
			// does not disturb a sequential read.
			if (offset < 0 || offset >= streamSize)
			{
				return null;
			}

			BiffRecord record = BiffRecord.Create(this.cachedData, (uint)offset);

			// A record whose declared size crosses streamSize is reported as null, even though it
			// was parsed.
			if (offset + record.Size > streamSize)
			{
				return null;
			}

			return record;
		}

		/// <summary>
		/// Преобразует структуру потока в структуру воркбука
		/// </summary>
		internal Bytescout.XLS.XLSWorkBook ReadWorkbook()
		{
			// The font collection is reset before anything else, so the loaded FONT records start
			// an empty table.
			Bytescout.XLS.XLSWorkBook wb = new Bytescout.XLS.XLSWorkBook();
			wb.fonts.Reset();

			// ReadGlobals has to run first. It fills the worksheet list and the StreamOffset of
			// each sheet, and it builds the tables and the converter that ReadWorksheet and
			// ReadCell use.
			this.ReadGlobals(wb);

			for (int i = 0; i < wb.Worksheets.Count; i++)
			{
				this.ReadWorksheet(wb, wb.Worksheets[i], i);
			}

			return wb;
		}

		/// <summary>
		/// Конвертирует свойства, определяемые потоком в свойства, определяемые воркбуком
		/// </summary>
		private void ReadGlobals(Bytescout.XLS.XLSWorkBook wb)
		{
			// Each call restarts from offset 0 and clears the logged records. Reading twice
			// therefore does not duplicate the (ID, offset) log that WriteWorkbook depends on.
			this.Seek(0, SeekOrigin.Begin);
			wb.pendingRecords.Clear();

			BiffRecord br = this.ReadRecord() as BiffRecord;
			BofRecord bof = br as BofRecord;

			// The first record must be a BOF record of the workbook-globals type. Otherwise the
			// stream is rejected.
			if (bof == null || bof.Type != Bytescout.XLS.Constants.BIFFTYPE.WorkbookGlobals)
			{
				throw new InvalidDataException("Oops! Stream has invalid data");
			}

			this.encoding = Encoding.Unicode;
			// BOF versions below 0x600 are rejected here, before any other record is read.
			if (bof.Version < 0x600)
			{
				throw new Bytescout.XLS.XLSException("Unsupported format of xls file");
			}

			bool readingSst = false;

			// Every global record, BOF included, is logged as an (ID, offset) pair. WriteWorkbook
			// later copies unchanged byte ranges of cachedData between these offsets.
			wb.pendingRecords.Add(new IndexPair((ushort)br.ID, br.Offset));

			this.fonts = new FontTable();
			this.formats = new ExtendedFormatTable();

			// The loop stops at the EOF case, or when ReadRecord returns null because a record
			// runs past the end of the stream.
			while ((br = this.ReadRecord()) != null)
			{
				wb.pendingRecords.Add(new IndexPair((ushort)br.ID, br.Offset));
				switch (br.ID)
				{
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.WINDOW1:
						wb.ActiveSheetIndex = ((WindowRecord)br).ActiveTab;
						break;
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.FILEPASS:
						throw new Bytescout.XLS.XLSException("The file is protected by the password. This function is not supported");

					case Bytescout.XLS.Constants.BIFFRECORDTYPE.FONT:

						this.fonts.AddFont(new Bytescout.XLS.BiffFont(br.GetRecordBytes()));
						break;
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.FORMAT:
						wb.recordSet.SetFormat((FormatEntry)br);
						break;
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.XF:
						this.formats.AddFormat(new Bytescout.XLS.ExtendedFormat(br.GetRecordBytes()));
						break;
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.BOUNDSHEET:
						BoundSheetRecord boundSheet = (BoundSheetRecord)br;
						// Only BOUNDSHEET entries whose type byte is 0 become worksheets. Other
						// sheet types are logged but not loaded.
						if ((byte)boundSheet.Type == 0)
						{
							boundSheet.UseEncoding = this.encoding;
							wb.Worksheets.AddExisting(new Bytescout.XLS.Worksheet(boundSheet, wb));
						}
						break;
					#region External links
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.EXTERNSHEET:
						wb.externalSheetRecord = new ExternalRefTable(br.GetRecordBytes());
						break;
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.EXTERNNAME:
						// EXTERNNAME, XCT and CRN records belong to the most recent SUPBOOK. If
						// none has been read yet, they are dropped.
						if (wb.nameRecords.Count > 0)
						{
							ExternalName externalName = (ExternalName)br;
							externalName.SBType = wb.nameRecords[wb.nameRecords.Count - 1].SBType;

							wb.nameRecords[wb.nameRecords.Count - 1].AddExternalName(externalName);
						}
						break;
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.XCT:
						if (wb.nameRecords.Count > 0)
						{
							CrnRecord xct = (CrnRecord)br;
							wb.nameRecords[wb.nameRecords.Count - 1].AddExternalBlock(xct);
						}
						break;
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.CRN:
						if (wb.nameRecords.Count > 0)
						{
							ValueRangeRecord crn = (ValueRangeRecord)br;
							wb.nameRecords[wb.nameRecords.Count - 1].AddCrnToLastBlock(crn);
						}
						break;
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.NAME:
						if (wb.nameRecords.Count > 0)
						{
							// NAME records are kept only once at least one SUPBOOK has been read.
							wb.definedNameRecords.Add((NameRecord)br);
						}
						break;
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.SUPBOOK:
						wb.nameRecords.Add((SupBook)br);
						break;
					#endregion
					#region SST information

					case Bytescout.XLS.Constants.BIFFRECORDTYPE.SST:
						this.sharedStrings = (SharedStringTable)br;
						readingSst = true;
						break;

					// CONTINUE records are appended to the SST only between the SST record and
					// EXTSST. CONTINUE records elsewhere are ignored.
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.CONTINUE:
						if (readingSst)
						{
							DataBlockRecord continueRecord = (DataBlockRecord)br;

							this.sharedStrings.AddContinuation(continueRecord);
						}

						break;
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.EXTSST:
						readingSst = false;
						break;
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.STYLE:
						break;

					#endregion
					// String parsing is delayed until EOF, because the SST content may be spread
					// over several CONTINUE records.
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.EOF:
						// Конец рабочей области
						if (this.sharedStrings != null)
						{
							this.sharedStrings.ReadStrings();
						}

						// fonts[0] becomes the workbook default. The converter is built here so
						// that it sees the complete font table.
						wb.DefaultFont = fonts[0];
						richTextConverter = new HtmlRichTextConverter(fonts);
						return;
				}
			}
		}

		/// <summary>
		/// Конвертирует свойства, определяемые потоком в свойства, определяемые рабочим листом
		/// </summary>
		public void ReadWorksheet(Bytescout.XLS.XLSWorkBook wb, Bytescout.XLS.Worksheet wsh, int ord)
		{
			// The stream read starts at this sheet's BOF.
			this.sharedFormulas = new Dictionary<string, byte[]>();
			this.Seek(wsh.StreamOffset, SeekOrigin.Begin);
			// FirstVisibleRow is set to the stream offset of the next sheet's BOF. For the last
			// sheet, it is set from the EOF offset further below.
			if (ord < wb.Worksheets.Count - 1)
			{
				wsh.FirstVisibleRow = (int)wb.Worksheets[ord + 1].StreamOffset;
			}

			BiffRecord br = this.ReadRecord() as BiffRecord;

			BofRecord bof = br as BofRecord;

			if (bof == null || bof.Type != Bytescout.XLS.Constants.BIFFTYPE.Worksheet)
			{
				throw new Exception("Worksheet reading error");
			}

			uint[] dbCellAddresses = new uint[0];
			// offset points at the record right after the BOF. The first pass reads by offset
			// through ReadRecordAt, so the stream position stays where Seek left it.
			int offset = bof.Offset + ((BiffRecord)bof).Size;

			// Walks every record up to the sheet's EOF and logs each one, as an (ID, offset) pair,
			// into drawingObjects.
			while (!((br = this.ReadRecordAt(offset)) is EofRecord))
			{
				wsh.drawingObjects.Add(new IndexPair((ushort)br.ID, br.Offset));

				offset += br.Size;
				switch (br.ID)
				{
					#region Indexes
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.INDEX:
						IndexRecord indexRecord = (IndexRecord)br;
						wsh.FirstRowIndex = (int)indexRecord.FirstExistingRow;
						// One is subtracted from the INDEX record's last row. For example,
						// LastExistingRow 10 gives LastRowIndex 9.
						wsh.LastRowIndex = (int)indexRecord.LastExistingRow - 1;
						dbCellAddresses = indexRecord.DbCellAddresses;

						break;
					#endregion

					#region Default row settings
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.DEFAULTROWHEIGHT:
						wsh.DefaultRowHeight = (br as DefaultRowHeightRecord).Height;
						break;
					#endregion

					#region Default column width
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.DEFCOLWIDTH:
						// Scales the DEFCOLWIDTH width by 256. A width of 8 is stored as 2048. A
						// STANDARDWIDTH record later in the stream overwrites this value.
						wsh.DefaultColumnWidth2 = (uint)((br as DefColWidthRecord)).Width * 256;
						break;

					case Bytescout.XLS.Constants.BIFFRECORDTYPE.COLINFO:
						ColInfoRecord colInfo = (ColInfoRecord)br;

						// The COLINFO range is inclusive at both ends. Every column in it gets the
						// record's width and XF.
						for (int i = colInfo.FirstColRange; i <= colInfo.LastColRange; i++)
						{
							wsh.Columns[i].columnWidth = colInfo.Width;
							ApplyFormat(wsh.workBook, ref wsh.Columns[i].formatRecord, ref wsh.Columns[i].fontRecord, ref wsh.Columns[i].numberFormatIndex, colInfo.XF);
						}

						break;
					#endregion

					#region Information about worksheet
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.DIMENSIONS:
						DimensionsRecord dimensions = (DimensionsRecord)br;

						// The DIMENSIONS last-column value is stored in FirstVisibleColumn.
						wsh.FirstVisibleColumn = (int)dimensions.LastColumn;

						break;
					#endregion
					#region Hidden columns
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.STANDARDWIDTH:
						wsh.DefaultColumnWidth2 = (br as StandardWidthRecord).Width;
						break;
					#endregion

					#region Window 2 records
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.WINDOW2:
						wsh.ViewOptions.options = (br as Window2Record).Flags;
						break;
					#endregion

					#region Merged cells
					case Bytescout.XLS.Constants.BIFFRECORDTYPE.MERGEDCELLS:
						MergedCellsRecord merged = (MergedCellsRecord)br;
						for (ushort n = 0; n < merged.CellRangesNumber; n++)
						{
							wsh.mergedRanges.Add(merged.GetCellRange(n));
						}
						break;

					#endregion
				}
			}

			// Adds the terminating EOF to the log as well.
			wsh.drawingObjects.Add(new IndexPair((ushort)br.ID, br.Offset));
			if ((wb.Worksheets.Count - 1) == ord)
			{
				if (br.ID == Bytescout.XLS.Constants.BIFFRECORDTYPE.EOF)
				{
					// For the last sheet, FirstVisibleRow is set to the EOF offset plus 5.
					wsh.FirstVisibleRow = br.Offset + 4 + 1;
				}
			}

			#region Cell information
			// Second pass, for cells. Rows and cells are read through the DBCELL addresses from
			// INDEX when there are any. Otherwise they are read in sequence further below.
			this.Seek(wsh.StreamOffset, SeekOrigin.Begin);

			br = this.ReadRecord();

			if (dbCellAddresses.Length > 0)
			{
				try
				{
					for (int i = 0; i < dbCellAddresses.Length; i++)
					{
						// Each DBCELL gives the offset of its block's first ROW record.
						// Consecutive ROW records are read until a record of another type appears.
						DbCellRecord dbCell = (DbCellRecord)this.ReadRecordAt((int)dbCellAddresses[i]);
						offset = dbCell.RowAddress;
						while (true)
						{
							BiffRecord record = this.ReadRecordAt(offset);
							offset += record.Size;

							if (!(record is RowRecord))
							{
								break;
							}

							RowRecord rowRecord = (RowRecord)record;

							wsh.Rows[rowRecord.RowIndex].rowHeight = rowRecord.RowHeight;
							wsh.Rows[rowRecord.RowIndex].defaultWidth = rowRecord.Flags;

							// Only rows with flag bit 128 set get their XF applied. Other rows
							// keep only their height and flags.
							if ((rowRecord.Flags & 128) == 128)
							{
								ApplyFormat(wsh.workBook, ref wsh.Rows[rowRecord.RowIndex].formatRecord, ref wsh.Rows[rowRecord.RowIndex].fontRecord, ref wsh.Rows[rowRecord.RowIndex].numberFormatIndex, rowRecord.XFormat);
							}
						}

						// The cell records of the block start at the first cell address in the
						// DBCELL. They run until the next DBCELL, or until EOF for the last block.
						offset = (int)dbCell.CellAddresses[0];

						while (true)
						{
							BiffRecord cellEntry = this.ReadRecordAt(offset);
							offset += cellEntry.Size;

							if (cellEntry is DbCellRecord)
							{
								break;
							}

							if (cellEntry is EofRecord)
							{
								if (ord == wb.Worksheets.Count - 1)
								{
									wsh.FirstVisibleRow = cellEntry.Offset + 4;
								}

								break;
							}

							// ARRAY and TABLE records are indexed by "row,col" of their first
							// cell, not stored as cells. A duplicate key makes Add throw, and the
							// whole indexed read then falls back to the sequential path.
							if (cellEntry is ArrayRecord)
							{
								if (wsh.arrayFormulaMap == null)
								{
									wsh.arrayFormulaMap = new Dictionary<String, ArrayRecord>();
								}

								ArrayRecord arrayRecord = (ArrayRecord)cellEntry;
								wsh.arrayFormulaMap.Add(arrayRecord.FirstRowIndex + "," + arrayRecord.FirstColumnIndex, arrayRecord);
								continue;
							}

							if (cellEntry is TableOpRecord)
							{
								if (wsh.tableOpMap == null)
								{
									wsh.tableOpMap = new Dictionary<String, TableOpRecord>();
								}

								TableOpRecord tableOp = (TableOpRecord)cellEntry;
								wsh.tableOpMap.Add(tableOp.FirstRowIndex + "," + tableOp.FirstColumnIndex, tableOp);
								continue;
							}

							CellRecord cellRecord = cellEntry as CellRecord;

							if (cellRecord != null)
							{
								// Если это формула с общей формулой - ищем запись SHRFRMLA
								if (cellRecord.ID == Bytescout.XLS.Constants.BIFFRECORDTYPE.FORMULA)
								{
									if (((FormulaRecord)cellRecord).SharedFormula)
									{
										// A shared-formula cell holds an Exp token at offset 2
										// that names the anchor cell. That anchor's row and column
										// form the lookup key.
										ExpToken token = (ExpToken)BiffToken.Create(((FormulaRecord)cellRecord).Formula, (ushort)2);

										uint sharedRow = token.Row;
										uint sharedCol = token.Col;

										if (!sharedFormulas.ContainsKey(sharedRow + "," + sharedCol))
										{
											// The first cell of a shared group is followed
											// directly by its SHRFMLA record. That record is read,
											// stored under the anchor key and skipped over. Later
											// cells of the same group find the key and skip none.
											SharedFormulaRecord sharedRecord = this.ReadRecordAt(offset) as SharedFormulaRecord;

											sharedFormulas.Add(sharedRow + "," + sharedCol, sharedRecord.Formula);

											offset += ((BiffRecord)sharedRecord).Size;
										}
									}
								}

								this.ReadCell(wsh, cellRecord);
							}
						}
					}
				}
				catch (Exception)
				{
					// Any failure while following the index clears the address list, which sends
					// control into the sequential read below. Cells already filled are simply
					// written again there.
					dbCellAddresses = new uint[0];
				}
			}

			if (dbCellAddresses.Length == 0)
			{
				// Shared formulas collected by a failed indexed pass are discarded, so the
				// sequential pass records each anchor afresh.
				this.sharedFormulas.Clear();
				// Если нет записи индекса - читаем ячейки подряд				
				this.Seek(wsh.StreamOffset, SeekOrigin.Begin);

				br = this.ReadRecord();

				// The BOF is skipped above. Each loop turn then reads one record, so the loop ends
				// with br holding the EOF record.
				while (!(br is EofRecord))
				{
					br = this.ReadRecord();
					switch (br.ID)
					{
						case Bytescout.XLS.Constants.BIFFRECORDTYPE.ROW:
							RowRecord rowRecord = (RowRecord)br;

							wsh.Rows[rowRecord.RowIndex].rowHeight = rowRecord.RowHeight;
							wsh.Rows[rowRecord.RowIndex].defaultWidth = rowRecord.Flags;

							if ((rowRecord.Flags & 128) == 128)
							{
								ApplyFormat(wsh.workBook, ref wsh.Rows[rowRecord.RowIndex].formatRecord, ref wsh.Rows[rowRecord.RowIndex].fontRecord, ref wsh.Rows[rowRecord.RowIndex].numberFormatIndex, rowRecord.XFormat);
							}
							break;
						// COLINFO records were already applied in the first pass.
						case Bytescout.XLS.Constants.BIFFRECORDTYPE.COLINFO:
							break;
						default:
							CellRecord cellRecord = br as CellRecord;
							if (cellRecord != null)
							{
								if (cellRecord.ID == Bytescout.XLS.Constants.BIFFRECORDTYPE.FORMULA && ((FormulaRecord)cellRecord).SharedFormula)
								{
									ExpToken token = (ExpToken)BiffToken.Create(((FormulaRecord)cellRecord).Formula, (ushort)2);
									if (!sharedFormulas.ContainsKey(token.Row + "," + token.Col))
									{
										// In the sequential path the SHRFMLA record is consumed
										// with ReadRecord, so it is never passed to ReadCell.
										SharedFormulaRecord sharedRecord = this.ReadRecord() as SharedFormulaRecord;
										sharedFormulas.Add(token.Row + "," + token.Col, sharedRecord.Formula);
									}
								}
								this.ReadCell(wsh, cellRecord);
							}
							break;
					}
				}
				if (ord == wb.Worksheets.Count - 1)
				{
					// For the last sheet, the EOF offset plus 4 is stored in FirstVisibleRow.
					wsh.FirstVisibleRow = br.Offset + 4;
				}
			}
			#endregion
		}

		internal void ReadCell(Bytescout.XLS.Worksheet wsh, CellRecord record)
		{
			// The cell at the record's row and column is fetched from the sheet. Its XF is kept in
			// defaultFlags and resolved to format, font and number format before the value is set.
			Bytescout.XLS.Cell cell = wsh.Cell((int)record.RowIndex, (int)record.ColumnIndex);
			cell.defaultFlags = record.XFormat;

			this.ApplyFormat(wsh.workBook, ref cell.format, ref cell.font, ref cell.numberFormatIndex, record.XFormat);

			switch (record.ID)
			{
				case Bytescout.XLS.Constants.BIFFRECORDTYPE.RSTRING:
					cell.cellType = Bytescout.XLS.Constants.CellType.LABEL;
					cell.stringValue = ((RichLabelCellRecord)record).Value;
					cell.formattedText = this.richTextConverter.ToHtml(((RichLabelCellRecord)record).Value, ((RichLabelCellRecord)record).FormattingRuns, cell.font);
					break;
				case Bytescout.XLS.Constants.BIFFRECORDTYPE.NUMBER:
					cell.cellType = Bytescout.XLS.Constants.CellType.NUMBER;
					cell.numericValue = ((NumberRecord)record).Value;
					break;
				case Bytescout.XLS.Constants.BIFFRECORDTYPE.LABEL:
					cell.cellType = Bytescout.XLS.Constants.CellType.LABEL;
					cell.stringValue = ((LabelRecord)record).Value;
					break;
				case Bytescout.XLS.Constants.BIFFRECORDTYPE.LABELSST:
					cell.cellType = Bytescout.XLS.Constants.CellType.LABEL;

					// LABELSST holds only an index into the SST loaded in ReadGlobals. Formatted
					// text is built only when that string carries formatting runs.
					UnicodeString sharedString = this.sharedStrings.GetUnicodeString(((LabelSstRecord)record).SSTIndex);

					cell.stringValue = sharedString.Value;
					if (sharedString.HasFormatting)
					{
						cell.formattedText = this.richTextConverter.ToHtml(sharedString.Value, sharedString.FormattingRuns, cell.font);
					}
					break;
				case Bytescout.XLS.Constants.BIFFRECORDTYPE.RK:
					cell.cellType = Bytescout.XLS.Constants.CellType.RK;
					cell.numericValue = ((RkRecord)record).Value;
					break;
				case Bytescout.XLS.Constants.BIFFRECORDTYPE.MULRK:
					// MULRK and MULBLANK cover columns from ColumnIndex through LastColumnIndex
					// inclusive. Each column gets its own XF, which is applied separately. For
					// example, columns 2 to 4 give three cells.
					for (int col = record.ColumnIndex; col <= ((MulRkRecord)record).LastColumnIndex; col++)
					{
						cell = wsh.Cell((int)record.RowIndex, col);
						cell.cellType = Bytescout.XLS.Constants.CellType.RK;
						cell.defaultFlags = ((MulRkRecord)record).GetXFormat((ushort)col);
						this.ApplyFormat(wsh.workBook, ref cell.format, ref cell.font, ref cell.numberFormatIndex, cell.defaultFlags);
						cell.numericValue = ((MulRkRecord)record).GetNumber((ushort)col);
					}
					break;
				case Bytescout.XLS.Constants.BIFFRECORDTYPE.BLANK:
					cell.cellType = Bytescout.XLS.Constants.CellType.BLANK;
					break;
				case Bytescout.XLS.Constants.BIFFRECORDTYPE.BOOLERR:
					// ValueType 0 marks a boolean, and only the value 1 reads as true. Any other
					// type stores the byte as an error code, with its text taken from ErrorCodes.
					if (((BoolErrRecord)record).ValueType == 0)
					{
						cell.Value = ((BoolErrRecord)record).Value == 1;
						break;
					}
					cell.errorCode = ((BoolErrRecord)record).Value;
					cell.numericValue = cell.errorCode;
					cell.stringValue = ErrorCodes.ErrorCodeToText(cell.errorCode);
					cell.cellType = Bytescout.XLS.Constants.CellType.BOOLERR;
					break;
				case Bytescout.XLS.Constants.BIFFRECORDTYPE.MULBLANK:
					for (int col = record.ColumnIndex; col <= ((MulBlankRecord)record).LastColumnIndex; col++)
					{
						cell = wsh.Cell((int)record.RowIndex, col);
						cell.cellType = Bytescout.XLS.Constants.CellType.BLANK;
						cell.defaultFlags = ((MulBlankRecord)record).GetColumnValue((ushort)col);
						this.ApplyFormat(wsh.workBook, ref cell.format, ref cell.font, ref cell.numberFormatIndex, cell.defaultFlags);
					}
					break;
				case Bytescout.XLS.Constants.BIFFRECORDTYPE.FORMULA:
					{
						((FormulaRecord)record).UseEncoding = this.encoding;
						// formulaResultType records what the cached result was. 0 is string, 1 is
						// boolean, 2 is error, 3 is empty (null) and 5 is number.
						object value = ((FormulaRecord)record).Value;

						if (value == null)
						{
							cell.stringValue = string.Empty;
							cell.formulaResultType = 3;
						}
						else if (value is double)
						{
							cell.numericValue = (double)value;
							cell.formulaResultType = 5;
						}
						else if (value is Bytescout.XLS.Constants.FORMULAERROR)
						{
							cell.errorCode = (byte)value;
							cell.numericValue = (byte)value;
							cell.stringValue = ErrorCodes.ErrorCodeToText((byte)value);
							cell.formulaResultType = 2;
						}
						else if (value is bool)
						{
							cell.numericValue = (bool)value ? 1 : 0;
							cell.stringValue = value.ToString();
							cell.formulaResultType = 1;
						}
						else if (value is string)
						{
							cell.stringValue = (string)value;
							cell.formulaResultType = 0;
						}

						if (((FormulaRecord)record).SharedFormula)
						{
							ExpToken token = (ExpToken)BiffToken.Create(((FormulaRecord)record).Formula, (ushort)2);

							uint sharedRow = token.Row;
							uint sharedCol = token.Col;
							uint row = (record as FormulaRecord).RowIndex;
							uint col = (record as FormulaRecord).ColumnIndex;

							// The anchor's tokens are shifted to this cell's row and column. This
							// needs the anchor key to have been stored already by ReadWorksheet,
							// or the lookup throws.
							cell.formulaBytes = FormulaConverter.OffsetRelativeRefs(this.sharedFormulas[sharedRow + "," + sharedCol], row, col);
						}
						else
						{
							cell.formulaBytes = ((FormulaRecord)record).Formula;
						}
						cell.cellType = Bytescout.XLS.Constants.CellType.FORMULA;

						// A shared formula now holds its own tokens, so it keeps no shared flag (0x08).
						cell.storedIndex = (ushort)(((FormulaRecord)record).Flags & ~0x08);
					}
					break;
				case Bytescout.XLS.Constants.BIFFRECORDTYPE.XCT:
				default:
					break;
			}
		}


		/// <summary>
		/// Получает формат, шрифт и числовой формат по индексу XF
		/// </summary>
		private void ApplyFormat(Bytescout.XLS.XLSWorkBook wb, ref Bytescout.XLS.ExtendedFormat xf, ref Bytescout.XLS.BiffFont fnt, ref ushort fmt, ushort xfIndex)
		{
			// XF indices go through the loaded formats table and are interned into the workbook's
			// own format collection, so equal formats share one object.
			if (xfIndex != 15)
			{
				xf = wb.formats.Intern(formats[xfIndex]);
				fmt = xf.NumberFormatIndex;

				// Font indices above 4 map one position lower in the loaded table, while 0 to 4
				// map directly. For example, FontRecordIndex 6 reads fonts[5].
				if (xf.FontRecordIndex > 4)
				{
					fnt = wb.fonts.GetOrAdd(fonts[xf.FontRecordIndex - 1]);
				}
				else
				{
					fnt = wb.fonts.GetOrAdd(fonts[xf.FontRecordIndex]);
				}
			}
			else
			{
				// XF 15 is the default format. It is set too, as a new cell may hold its row's or column's.
				xf = wb.formats[0];
				fnt = wb.fonts[0];
				fmt = xf.NumberFormatIndex;
			}
		}

		/// <summary>
		/// Сохраняет воркбук в файл
		/// </summary>
		public void WriteWorkbook(Bytescout.XLS.XLSWorkBook wb)
		{
			#region watermark

			// A watermark sheet with 15 bold red text cells in column 0 is added, unless a sheet
			// of that name already exists. Because it is added before PrepareFormats and
			// CollectStrings, its fonts and strings take part in writing.
			if (wb.Worksheets.ByName("Bytescout XLS DEMO") == null)
			{
				Bytescout.XLS.Worksheet demoSheet = wb.Worksheets.Add("Bytescout XLS DEMO");

				for (int dsr = 0; dsr < 15; dsr++)
				{
					demoSheet.Cell(dsr, 0).Value = "MADE WITH DEMO VERSION OF Bytescout XLS library for .NET version 1.40 RC1";
					demoSheet.Cell(dsr, 0).Font = new System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Bold);
					demoSheet.Cell(dsr, 0).FontColor = System.Drawing.Color.Red;
				}
			}
			#endregion

			this.writer.Reset();
			uint sstsize = 0;

			List<byte> sst = new List<byte>();
			int begindelta = 0;

			byte[] bef = new byte[0];
			// Splicing mode applies when a stream was loaded and its global records were logged.
			// Original byte ranges between logged offsets are copied unchanged, and only fonts,
			// formats, sheets, external references and the SST are regenerated.
			if (base.cachedData != null &&
				wb.pendingRecords.Count > 0)
			{
				// Стадия: редактирование или сохранение на основе, сопровождаемое выбором таблицы

				// Установка данных до записи
				int n0 = wb.pendingRecords[0].Count;

				begindelta = 1;
				// Finds the first WINDOW1 or FONT record. The original bytes from the BOF up to
				// that record are copied unchanged.
				for (; wb.pendingRecords[begindelta].Index != (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.WINDOW1 &&
					wb.pendingRecords[begindelta].Index != (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.FONT; begindelta++)
				{
				}
				int n_03 = wb.pendingRecords[begindelta].Count;

				bef = new byte[n_03 - n0];
				Array.Copy(base.cachedData, n0, bef, 0, bef.Length);

				this.writer.AppendBytes(bef);

				// Стадия: сопровождаемое выбором таблицы
				if (wb.pendingRecords[begindelta].Index == (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.WINDOW1)
				{
					// Изменение активной таблицы
					WindowRecord w = new WindowRecord(base.cachedData, (uint)wb.pendingRecords[begindelta].Count);
					// Only the active tab is changed. The rest of the original WINDOW1 is kept as
					// it was parsed.
					w.ActiveTab = wb.ActiveSheetIndex;

					this.writer.AppendBytes(w.GetRecordBytes());

					begindelta++;
					// The original records after WINDOW1, up to the first FONT, are copied
					// unchanged.
					int n_05 = wb.pendingRecords[begindelta].Count;
					for (; wb.pendingRecords[begindelta].Index != (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.FONT; begindelta++);
					int n_0l = wb.pendingRecords[begindelta].Count;

					bef = new byte[n_0l - n_05];
					Array.Copy(base.cachedData, n_05, bef, 0, bef.Length);

					this.writer.AppendBytes(bef);
				}

				// Пересчет индексов форматов
				this.PrepareFormats(wb);

				// Сохранение таблицы SST в поток
				sstsize = this.CollectStrings(wb);

				// Сохранение шрифтов
				this.WriteFonts();

				// Сохранение числовых форматов
				this.WriteBuiltinNames(wb.recordSet);

				// Сохранение расширенных форматов
				this.WriteFormats();

				// Стадия: резервирование расширенных форматов
				for (; wb.pendingRecords[begindelta].Index != (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.STYLE; begindelta++);
				// The old FONT, FORMAT and XF records are skipped. The original bytes from the
				// first STYLE up to the first BOUNDSHEET are kept, because the rebuilt XF list is
				// written just above them.
				n0 = wb.pendingRecords[begindelta].Count;

				for (; wb.pendingRecords[begindelta].Index != (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.BOUNDSHEET; begindelta++);
				n_03 = wb.pendingRecords[begindelta].Count;

				bef = new byte[n_03 - n0];
				Array.Copy(base.cachedData, n0, bef, 0, bef.Length);

				this.writer.AppendBytes(bef);

				// The SST bytes are built now but appended only later, after the sheet and
				// external reference records.
				sst = this.BuildSstRecord(sstsize, writer.DataSize);

			}
			else
			{
				// Стадия: Чистое сохранение
				// Установка данных до записи
				this.PrepareFormats(wb);
				// Fresh mode writes every global record itself: BOF, WINDOW1, fonts, number
				// formats, XFs and one style.
				this.writer.WriteBof(Bytescout.XLS.Constants.BIFFTYPE.WorkbookGlobals);
				this.WriteWindowSettings(wb);

				// Сохранение таблицы SST в поток
				sstsize = this.CollectStrings(wb);

				// Сохранение шрифтов
				this.WriteFonts();

				// Сохранение числовых форматов
				this.WriteBuiltinNames(wb.recordSet);

				// Сохранение расширенных форматов
				this.WriteFormats();

				// Fresh mode writes a single default STYLE record.
				this.WriteStyles();

				sst = this.BuildSstRecord(sstsize, writer.DataSize);

			}

			// Модификация смещения записей
			for (int i = 0; i < wb.Worksheets.Count; i++)
			{
				// FirstRowOffset is the position of the offset field in this BOUNDSHEET, just
				// after the 4-byte header. If DataSize is 500, the field sits at 504 and is
				// patched once the sheet's start is known.
				wb.Worksheets[i].FirstRowOffset = writer.DataSize + 4;

				this.WriteSheetName(wb.Worksheets[i].Name, 0);
			}

			// Продолжение стадии резервирования расширенных форматов
			if (begindelta != 0)
			{
				// Skips the original BOUNDSHEET records, since new ones were just written. If a
				// COUNTRY record follows them, it is copied unchanged.
				for (; wb.pendingRecords[begindelta].Index == (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.BOUNDSHEET; begindelta++)
				{
				}

				int n_04 = wb.pendingRecords[begindelta].Count;
				if (wb.pendingRecords[begindelta].Index == (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.COUNTRY)
				{
					begindelta++;
					int n_05 = wb.pendingRecords[begindelta].Count;

					bef = new byte[n_05 - n_04];
					Array.Copy(base.cachedData, n_04, bef, 0, bef.Length);

					this.writer.AppendBytes(bef);
				}
			}

			// Набор записей, под внешние смещения
			if (wb.externalSheetRecord != null)
			{
				// Each SUPBOOK is written together with its attached EXTERNNAME, XCT and CRN data,
				// followed by EXTERNSHEET.
				for (int i = 0; i < wb.nameRecords.Count; i++)
				{
					this.writer.AppendBytes(wb.nameRecords[i].ToBytes());
				}
				this.writer.AppendBytes(wb.externalSheetRecord.GetRecordBytes());
			}

			// Стадия: пост-резервирование расширенных форматов
			if (begindelta != 0)
			{
				// Skips the original external reference records, since they were just regenerated.
				// The bytes from there up to the original SST are then copied.
				for (; wb.pendingRecords[begindelta].Index == (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.SUPBOOK ||
					wb.pendingRecords[begindelta].Index == (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.EXTERNSHEET ||
					wb.pendingRecords[begindelta].Index == (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.EXTERNNAME ||
					wb.pendingRecords[begindelta].Index == (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.XCT ||
					wb.pendingRecords[begindelta].Index == (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.CRN; begindelta++)
				{
				}

				int n_04 = wb.pendingRecords[begindelta].Count;

				for (; wb.pendingRecords[begindelta].Index != (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.SST && begindelta < wb.pendingRecords.Count - 1; begindelta++)
				{
				}

				if (begindelta < wb.pendingRecords.Count - 1)
				{
					int n_05 = wb.pendingRecords[begindelta].Count;

					bef = new byte[n_05 - n_04];
					Array.Copy(base.cachedData, n_04, bef, 0, bef.Length);

					this.writer.AppendBytes(bef);
				}
				else
				{
					// If no SST was found, everything up to the last logged record is copied.
					// begindelta is then set to 0 so that nothing after the new SST is copied.
					int n_05 = wb.pendingRecords[wb.pendingRecords.Count - 1].Count;

					bef = new byte[n_05 - n_04];
					Array.Copy(base.cachedData, n_04, bef, 0, bef.Length);

					this.writer.AppendBytes(bef);
					begindelta = 0;
				}
			}

			// Запись таблицы SST
			this.writer.AppendBytes(sst.ToArray());

			// Продолжение стадии пост-резервирования расширенных форматов
			if (begindelta != 0)
			{
				// After the new SST, the original records that follow EXTSST are copied up to EOF,
				// without any XFCRC and XFEXT runs.
				for (; begindelta < wb.pendingRecords.Count && wb.pendingRecords[begindelta].Index != (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.EXTSST; begindelta++)
				{
				}
				if (begindelta < wb.pendingRecords.Count)
				{
					// n_05 is the offset of the record after EXTSST, which is where the next copy
					// starts.
					int n_05 = wb.pendingRecords[begindelta + 1].Count;

					while (wb.pendingRecords[begindelta].Index != (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.EOF)
					{
						// Each XFCRC run ends a copied range. The range restarts at the first
						// record past the run of XFCRC and XFEXT records.
						if (wb.pendingRecords[begindelta].Index == (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.XFCRC)
						{
							int n0 = wb.pendingRecords[begindelta].Count;
							bef = new byte[n0 - n_05];
							Array.Copy(base.cachedData, n_05, bef, 0, bef.Length);

							this.writer.AppendBytes(bef);

							while (wb.pendingRecords[begindelta].Index == (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.XFCRC ||
								wb.pendingRecords[begindelta].Index == (ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.XFEXT)
							{
								begindelta++;
							}
							n_05 = wb.pendingRecords[begindelta].Count;
						}
						else
						{
							begindelta++;
						}
					}
					int n0_2 = wb.pendingRecords[begindelta].Count;

					bef = new byte[n0_2 - n_05];
					Array.Copy(base.cachedData, n_05, bef, 0, bef.Length);

					this.writer.AppendBytes(bef);
				}
			}

			// Разворачивание потока
			this.writer.AppendEof();

			// Смещения рабочих листов
			for (int i = 0; i < wb.Worksheets.Count; i++)
			{
				// The real start of each sheet is patched into its BOUNDSHEET, and the sheet's
				// records are appended right after. This makes each sheet's offset the buffer
				// length at that moment.
				this.writer.OverwriteAt(BitConverter.GetBytes((uint)writer.DataSize), wb.Worksheets[i].FirstRowOffset);

				WorksheetBiffWriter sheetWriter = new WorksheetBiffWriter(
					wb.Worksheets[i],
					(uint)writer.DataSize,
					this.cachedData,
					this.stringTable,
					this.richTextConverter);
				this.writer.AppendBytes(sheetWriter.ToBytes());
			}

			// Short outputs are padded with zero bytes up to 4096. For example, 3000 bytes get
			// 1096 bytes of padding.
			if (writer.DataSize < 4096)
			{
				byte[] padding;

				padding = new byte[4096 - writer.DataSize];
				writer.AppendBytes(padding);
			}

			base.SetData(writer.ToBytes());
		}


		/// <summary>
		/// Рассчитывает индексы шрифтов и форматов столбцов, строк и ячеек
		/// </summary>
		private void PrepareFormats(Bytescout.XLS.XLSWorkBook wb)
		{
			// Without loaded fonts, the default font is used five times so that indices 0 to 4
			// exist.
			if (fonts == null)
			{
				fonts = new FontTable();
				for (int i = 0; i < 5; i++)
				{
					fonts.AddFont(wb.DefaultFont);
				}
			}

			if (formats == null)
			{
				formats = new ExtendedFormatTable();

				Bytescout.XLS.ExtendedFormat xf = new Bytescout.XLS.ExtendedFormat(Bytescout.XLS.Constants.XF_TYPE_PROT.XF_STYLE);

				// Without loaded formats, 15 style XFs are created at indices 0 to 14, followed by
				// one cell XF at index 15. Index 15 is the one ApplyFormat treats as the default.
				for (int i = 0; i <= 14; i++)
				{
					formats.AddFormat(xf);
				}

				formats.AddFormat(new Bytescout.XLS.ExtendedFormat(Bytescout.XLS.Constants.XF_TYPE_PROT.XF_CELL));
			}

			// Every column, every row from FirstRow through LastRow, and every cell between a
			// row's colMin and colMax gets its XF index recomputed. This can add fonts and
			// formats, so it must run before WriteFonts and WriteFormats.
			for (int ordi = 0; ordi < wb.Worksheets.Count; ordi++)
			{
				for (int coli = 0; coli < wb.Worksheets[ordi].Columns.Count; coli++)
				{
					Bytescout.XLS.Column Col = wb.Worksheets[ordi].Columns[coli];
					Col.defaultFormatIndex = this.GetFormatIndex(Col.fontRecord, Col.formatRecord);
				}

				if (wb.Worksheets[ordi].FirstRow > -1)
				{
					for (int rowi = wb.Worksheets[ordi].FirstRow; rowi <= wb.Worksheets[ordi].LastRow; rowi++)
					{
						Bytescout.XLS.Row Rw = wb.Worksheets[ordi].Rows[rowi];
						Rw.defaultFormatIndex = this.GetFormatIndex(Rw.fontRecord, Rw.formatRecord);

						// A colMin of -1 skips the row's cells, which is how a row with no cells
						// is handled.
						for (int colIndex = wb.Worksheets[ordi].Rows[rowi].colMin; colIndex > -1 && colIndex <= wb.Worksheets[ordi].Rows[rowi].colMax; colIndex++)
						{
							Bytescout.XLS.Cell cell = wb.Worksheets[ordi].Rows[rowi][colIndex];
							if (cell != null)
							{
								cell.defaultFlags = this.GetFormatIndex(cell.font, cell.format);
							}
						}
					}
				}
			}

		}

		/// <summary>
		/// Добавляет в таблиц шрифт и XF формат и возвращает индекс
		/// </summary>
		private ushort GetFormatIndex(Bytescout.XLS.BiffFont fnt, Bytescout.XLS.ExtendedFormat xf)
		{
			// The font's position in the table becomes part of the XF, so equal formats that use
			// different fonts get different indices.
			ushort fontIndex = fonts.GetFontIndex(fnt);

			return (ushort)formats.GetOrAddIndex(xf, fontIndex);
		}

		/// <summary>
		/// Рассчитывает результирующую файловую таблицу SST
		/// </summary>
		internal uint CollectStrings(Bytescout.XLS.XLSWorkBook wb)
		{
			uint count = 0;

			new StringKeyHasher();

			// Ordinal sorting gives the SST a fixed order for the string keys. WorksheetBiffWriter
			// receives this table together with the converter rebuilt below.
			this.stringTable = new SortedList<string, SharedStringEntry>(StringComparer.Ordinal);

			richTextConverter = new HtmlRichTextConverter(fonts);

			for (int ordi = 0; ordi < wb.Worksheets.Count; ordi++)
			{
				if (wb.Worksheets[ordi].FirstRow > -1)
				{
					// Цикл по строкам вывода
					for (int rowi = wb.Worksheets[ordi].FirstRow; rowi <= wb.Worksheets[ordi].LastRow; rowi++)
					{
						for (int colIndex = wb.Worksheets[ordi].Rows[rowi].colMin; colIndex > -1 && colIndex <= wb.Worksheets[ordi].Rows[rowi].colMax; colIndex++)
						{
							// Only LABEL cells with a non-null value are collected.
							if (wb.Worksheets[ordi].Cell(rowi, colIndex).Value != null &&
								wb.Worksheets[ordi].Cell(rowi, colIndex).cellType == Bytescout.XLS.Constants.CellType.LABEL)
							{
								// count includes repeats. It becomes the SST's total count, while
								// stringTable.Count is the unique count. For example, cells "a",
								// "b", "a" give 3 and 2.
								count++;

								SharedStringEntry SiNew;

								// Cells with empty or null formatted text are stored as plain
								// strings. Others carry font-run bytes built from the formatted
								// text and the cell's font.
								if (wb.Worksheets[ordi].Cell(rowi, colIndex).ValueFormatted == "" ||
									wb.Worksheets[ordi].Cell(rowi, colIndex).ValueFormatted == null)
								{
									SiNew = new SharedStringEntry(wb.Worksheets[ordi].Cell(rowi, colIndex).stringValue);
								}
								else
								{
									byte[] bit = richTextConverter.ToFontRunBytes(wb.Worksheets[ordi].Cell(rowi, colIndex).ValueFormatted,
										wb.Worksheets[ordi].Cell(rowi, colIndex).font); 
									SiNew = new SharedStringEntry(wb.Worksheets[ordi].Cell(rowi, colIndex).stringValue, bit);
								}

								// Entries with an existing key are not added again.
								if (!stringTable.ContainsKey(SiNew.Key))
								{
									stringTable.Add(SiNew.Key, SiNew);
								}
							}
						}
					}
				}
			}

			return count;
		}

		/// <summary>
		/// Рассчитывает двоичный код таблицы SST
		/// </summary>
		internal List<byte> BuildSstRecord(uint datasize, int datalen)
		{
			// With no strings, nothing is written, not even an SST or EXTSST record.
			if (this.stringTable.Count > 0)
			{
				List<byte> _sstString = new List<byte>();

				_sstString.AddRange(BitConverter.GetBytes((ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.SST));
				_sstString.AddRange(BitConverter.GetBytes((ushort)0));

				// After the SST header come the total string count and the unique count. The
				// length field is left at 0 until the record is closed.
				_sstString.AddRange(BitConverter.GetBytes(datasize));
				_sstString.AddRange(BitConverter.GetBytes((uint)this.stringTable.Count));

				List<byte> _sstInd = new List<byte>();

				_sstInd.AddRange(BitConverter.GetBytes((ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.EXTSST));
				_sstInd.AddRange(BitConverter.GetBytes((ushort)0));

				// EXTSST starts with the number of strings per bucket, which is 8.
				_sstInd.AddRange(BitConverter.GetBytes((ushort)8));

				// lensst and lenInd are the byte sizes of the current record of each list, header
				// included, so 12 and 6 at the start. They are used to find that record's length
				// field and to detect the size limit.
				int lensst = _sstString.Count;
				int lenInd = _sstInd.Count;

				byte[] Bit = new byte[2];

				for (int i = 0; i < this.stringTable.Count; i++)
				{
					byte[] bit = CellValueEncoder.EncodeSharedString(this.stringTable.Values[i]);

					// 8228 caps a record's total size including its 4-byte header. A string that
					// would cross it closes the current record and opens a CONTINUE record.
					// Strings are never split between records.
					if (lensst + bit.Length > 8228)
					{
						BitConverter.GetBytes((ushort)(lensst - 4)).CopyTo(Bit, 0);
						// Count minus lensst gives the start of the current record, and +2 is its
						// length field. For example, with 12 bytes in a 12-byte record, bytes 2
						// and 3 are patched.
						_sstString[_sstString.Count - lensst + 2] = Bit[0];
						_sstString[_sstString.Count - lensst + 3] = Bit[1];

						_sstString.AddRange(BitConverter.GetBytes((ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.CONTINUE));
						_sstString.AddRange(BitConverter.GetBytes((ushort)0));

						lensst = 4;
					}

					// This is true only for multiples of 8, so strings 0, 8, 16 and so on each get
					// an EXTSST bucket entry.
					if (Math.IEEERemainder(i, 8) == 0)
					{
						if (lenInd + 8 > 8228)
						{
							BitConverter.GetBytes((ushort)(lenInd - 4)).CopyTo(Bit, 0);
							_sstInd[_sstInd.Count - lenInd + 2] = Bit[0];
							_sstInd[_sstInd.Count - lenInd + 3] = Bit[1];

							_sstInd.AddRange(BitConverter.GetBytes((ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.CONTINUE));
							_sstInd.AddRange(BitConverter.GetBytes((ushort)0));

							lenInd = 4;
						}

						// Each bucket entry holds an absolute stream position, namely the SST's
						// starting offset datalen plus the bytes written so far. It also holds the
						// offset inside the current record and two reserved zero bytes.
						_sstInd.AddRange(BitConverter.GetBytes((uint)(datalen + _sstString.Count)));
						_sstInd.AddRange(BitConverter.GetBytes((ushort)lensst));
						_sstInd.AddRange(BitConverter.GetBytes((ushort)0));

						lenInd += 8;
					}

					_sstString.AddRange(bit);
					lensst += bit.Length;
				}
				// The final SST and EXTSST records are closed by patching their length fields in
				// the same way.
				BitConverter.GetBytes((ushort)(lensst - 4)).CopyTo(Bit, 0);
				_sstString[_sstString.Count - lensst + 2] = Bit[0];
				_sstString[_sstString.Count - lensst + 3] = Bit[1];

				BitConverter.GetBytes((ushort)(lenInd - 4)).CopyTo(Bit, 0);
				_sstInd[_sstInd.Count - lenInd + 2] = Bit[0];
				_sstInd[_sstInd.Count - lenInd + 3] = Bit[1];

				List<byte> _sst = new List<byte>();
				_sst.AddRange(_sstString.ToArray());
				_sst.AddRange(_sstInd.ToArray());
				return _sst;
			}
			return new List<byte>();
		}

		/// <summary>
		/// Добавляет в поток запись Sheetname
		/// </summary>
		internal void WriteSheetName(string name, int offset)
		{
			int len;
			byte[] bit = CellValueEncoder.EncodeString(name);

			// The data is a 4-byte offset, 2 flag bytes and the encoded name.
			len = 6 + bit.Length;


			byte[] byts = new byte[len + 4];
			BitConverter.GetBytes((ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.BOUNDSHEET).CopyTo(byts, 0);
			BitConverter.GetBytes((ushort)len).CopyTo(byts, 2);

			// The offset is a placeholder. WriteWorkbook overwrites it later through
			// FirstRowOffset.
			BitConverter.GetBytes((uint)offset).CopyTo(byts, 4);
			BitConverter.GetBytes((ushort)0).CopyTo(byts, 8);

			Array.Copy(bit, 0, byts, 10, bit.Length);

			this.writer.AppendBytes(byts);
		}

		/// <summary>
		/// Сохраняет в поток запись Window1
		/// </summary>
		internal void WriteWindowSettings(Bytescout.XLS.XLSWorkBook wb)
		{
			// A WINDOW1 record with a 4-byte header and 18 data bytes, with fixed values except
			// for the active sheet index.
			byte[] bit = new byte[22];
			BitConverter.GetBytes((ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.WINDOW1).CopyTo(bit, 0);
			BitConverter.GetBytes((ushort)18).CopyTo(bit, 2);

			BitConverter.GetBytes((ushort)0).CopyTo(bit, 4);
			BitConverter.GetBytes((ushort)0).CopyTo(bit, 6);

			BitConverter.GetBytes((ushort)9660).CopyTo(bit, 8);
			BitConverter.GetBytes((ushort)5490).CopyTo(bit, 10);

			ushort options = 56;
			BitConverter.GetBytes(options).CopyTo(bit, 12);
			// The active sheet index is the only field taken from the workbook.
			BitConverter.GetBytes(wb.ActiveSheetIndex).CopyTo(bit, 14);

			BitConverter.GetBytes((ushort)0).CopyTo(bit, 16);

			BitConverter.GetBytes((ushort)1).CopyTo(bit, 18);

			BitConverter.GetBytes((ushort)600).CopyTo(bit, 20);
			this.writer.AppendBytes(bit);
		}

		/// <summary>
		/// Сохраняет в поток таблицу шрифтов
		/// </summary>
		internal void WriteFonts()
		{
			for (int i = 0; i < fonts.Count; i++)
			{
				this.writer.AppendBytes(fonts[i].Serialize());
			}
		}

		/// <summary>
		/// Сохраняет в поток числовые форматы
		/// </summary>
		internal void WriteBuiltinNames(NumberFormatTable fm)
		{
			// Writes formats 5 to 8 and 0x29 to 0x2C from the table, then every custom format with
			// its own index.
			for (ushort i = 0x0005; i < 0x0009; i++)
			{
				this.WriteNameRecord(i, fm.GetFormat(i));
			}

			for (ushort i = 0x0029; i < 0x002D; i++)
			{
				this.WriteNameRecord(i, fm.GetFormat(i));
			}

			for (int i = 0; i < fm.CustomFormats.Count; i++)
			{
				WriteNameRecord(fm.CustomFormats.Keys[i], fm.CustomFormats.Values[i]);
			}
		}


		/// <summary>
		/// Сохраняет в поток запись числового формата
		/// </summary>
		internal void WriteNameRecord(ushort tab, string txt)
		{
			List<byte> c = new List<byte>();

			c.AddRange(BitConverter.GetBytes((ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.FORMAT));

			byte[] d = CellValueEncoder.EncodeUnicode(txt);

			// The record length counts the 2-byte format index plus the encoded text.
			c.AddRange(BitConverter.GetBytes((ushort)(d.Length + 2)));

			c.AddRange(BitConverter.GetBytes(tab));

			c.AddRange(d);

			this.writer.AppendBytes(c.ToArray());
		}

		/// <summary>
		/// Сохраняет в поток расширенные форматы
		/// </summary>
		internal void WriteFormats()
		{
			// XF records are written in table order, because cell XF indices are positions in this
			// table.
			for (int i = 0; i < formats.Count; i++)
			{
				this.writer.AppendBytes(formats[i].GetData());
			}
		}

		internal void WriteStyles()
		{
			this.WriteDefaultStyle();
		}

		internal void WriteDefaultStyle()
		{
			// A STYLE record: 4-byte header, then the 0x8000 value and the two bytes 0 and 0xff.
			byte[] bit = new byte[8];

			BitConverter.GetBytes((ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.STYLE).CopyTo(bit, 0);
			BitConverter.GetBytes((ushort)4).CopyTo(bit, 2);

			BitConverter.GetBytes((ushort)0x8000).CopyTo(bit, 4);

			bit[6] = 0;
			bit[7] = 0xff;

			this.writer.AppendBytes(bit);
		}

		internal void WritePalette()
		{
			byte[] bit = new byte[230];

			BitConverter.GetBytes((ushort)Bytescout.XLS.Constants.BIFFRECORDTYPE.PALETTE).CopyTo(bit, 0);
			BitConverter.GetBytes((ushort)226).CopyTo(bit, 2);
			BitConverter.GetBytes((ushort)56).CopyTo(bit, 4);

			for (int i = 0; i < Bytescout.XLS.Constants.XLSPallette.Palette.Length; i++)
			{
				long dat = (((long)Bytescout.XLS.Constants.XLSPallette.Palette[i].R) << 24) + (((long)Bytescout.XLS.Constants.XLSPallette.Palette[i].G) << 16) + (((long)Bytescout.XLS.Constants.XLSPallette.Palette[i].B) << 8);
				BitConverter.GetBytes((uint)dat).CopyTo(bit, 6 + i * 4);
			}
		}

		#endregion
	}
}
