/*
 * Serializes one worksheet into BIFF records held in the inherited byte buffer, and separately
 * computes CRC-32 checksums over streams. The constructor does all the work. With no old stream,
 * or an empty drawingObjects list, it writes COLINFO, DIMENSION, 32-row blocks of ROW and cell
 * records each closed by a DBCELL, WINDOW2, STANDARDWIDTH and MERGEDCELLS, then prepends INDEX and
 * BOF and appends EOF. With an old stream it instead copies byte ranges of that stream between
 * freshly written DIMENSION, cell blocks, WINDOW2, STANDARDWIDTH and MERGEDCELLS records.
 * Row-block writing records where each DBCELL lands, and WriteIndexRecord must run after all
 * blocks because it turns those positions into absolute offsets.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Bytescout.XLS;

namespace BiffExport
{
  //сериализация ячеек
  internal class WorksheetBiffWriter : RecordBuffer
  {
    /// <summary>
    /// Absolute position of this sheet's substream in the output; WriteIndexRecord adds it to each
    /// DBCELL position so INDEX holds stream-wide offsets.
    /// </summary>
    internal uint StreamOffset;
    protected Bytescout.XLS.Worksheet sheet;
    /// <summary>
    /// Position in Bytes of each DBCELL at the moment it was appended, one per 32-row block, in
    /// block order; these are relative to the buffer before INDEX and BOF are put in front.
    /// </summary>
    protected List<int> RowBlockOffsets = new List<int>();
    /// <summary>
    /// Sorted by entry key, so a key's position in this list is the index a 0xFD record stores; the
    /// shared string table has to be written in the same order for those indexes to match.
    /// </summary>
    protected System.Collections.Generic.SortedList<string, Bytescout.XLS.Records2.SharedStringEntry> SharedStrings;
    /// <summary>
    /// Turns a cell's formatted text into the font-run bytes that become part of a shared string
    /// key.
    /// </summary>
    protected HtmlRichTextConverter RichTextStore;
    /// <summary>
    /// Used only by WriteRowInfo, to measure the height of text in a row's font.
    /// </summary>
    private System.Drawing.Graphics measureGraphics = new System.Windows.Forms.Control().CreateGraphics();
    /// <summary>
    /// Builds the sheet's whole record stream during construction. When oldstream is given, each
    /// drawingObjects entry is read as a record id (Index) and that record's byte offset in
    /// oldstream (Count), and old bytes are copied between new records.
    /// </summary>
    public WorksheetBiffWriter(Bytescout.XLS.Worksheet worksheet, uint offset, byte[] oldstream, System.Collections.Generic.SortedList<string, Bytescout.XLS.Records2.SharedStringEntry> sst, HtmlRichTextConverter rtext)
    {
        measureGraphics = new System.Windows.Forms.Control().CreateGraphics();
      sheet = worksheet;
      StreamOffset = offset;
      SharedStrings = sst;
      RichTextStore = rtext;
      if (oldstream != null && worksheet.drawingObjects.Count > 0)
        {
            // Find the old DIMENSION (0x200) entry; the scan has no bound of its own, so the list
            // must contain one. On the way, an INDEX (0x20B) entry sets the copy start to the
            // record after it, so the old INDEX itself is dropped.
            int iblock = 0;
            int offsetOld = 0;
            for (; worksheet.drawingObjects[iblock].Index != 0x200; iblock++)
            {
                if (worksheet.drawingObjects[iblock].Index == 0x20B)
                {
                    offsetOld = worksheet.drawingObjects[iblock + 1].Count;
                }
            }

            // Without an INDEX entry, copying starts at the first record, or at the second when
            // the first is a 0x5E record, which is written again later in front of INDEX.
            if (offsetOld == 0)
            {
                if (worksheet.drawingObjects[0].Index == 0x5E)
                {
                    offsetOld = worksheet.drawingObjects[1].Count;
                }
                else
                {
                    offsetOld = worksheet.drawingObjects[0].Count;
                }
            }

            // Copy old bytes from the start point up to, but not including, the old DIMENSION,
            // which the new one replaces; the difference of the two Count offsets is the slice
            // length.
            int offsetNew = worksheet.drawingObjects[iblock].Count;
            byte[] buffer = new byte[offsetNew - offsetOld];
            Array.Copy(oldstream, offsetOld, buffer, 0, buffer.Length);
            Bytes.AddRange(buffer);
            WriteDimensions();//запись DIMENSION
            WriteRowBlocks();//запись ячеек

            //после последнего DBCELL
            // Copying resumes after the last DBCELL, row or cell record (a file may have no
            // DBCELL), or right after the old DIMENSION when the sheet had no cells.
            iblock++;
            ushort[] cellTable = { 0xD7, 0x208, 0xFD, 0x204, 0xD6, 0x203, 0x27E, 0xBD, 0x201, 0xBE, 0x205, 0x06, 0x207, 0x4BC, 0x221, 0x236 };
            for (int i = iblock; i < worksheet.drawingObjects.Count; i++)
            {
                if (Array.IndexOf(cellTable, worksheet.drawingObjects[i].Index) >= 0)
                {
                    iblock = i + 1;
                }
            }

            // Copy everything from there up to the old WINDOW2 (0x23E), which the new WINDOW2
            // replaces; this loop also depends on such an entry existing.
            offsetOld = worksheet.drawingObjects[iblock].Count;
            for (; worksheet.drawingObjects[iblock].Index != 0x23E; iblock++)
            { }
            offsetNew = worksheet.drawingObjects[iblock].Count;
            buffer = new byte[offsetNew - offsetOld];
            Array.Copy(oldstream, offsetOld, buffer, 0, buffer.Length);
            Bytes.AddRange(buffer);

            //запись WINDOW2
            WriteViewOptions(worksheet);

            // Copy from the record after the old WINDOW2 through the last 0xA0, 0x41 or 0x1D
            // record; when none follow, iblock stays put and the copied slice is empty.
            iblock++;
            offsetOld = worksheet.drawingObjects[iblock].Count;
            for (int i = iblock; i < worksheet.drawingObjects.Count; i++)
            {
                if (worksheet.drawingObjects[i].Index == 0xA0 || worksheet.drawingObjects[i].Index == 0x41 || worksheet.drawingObjects[i].Index == 0x1D)
                {
                    iblock = i + 1;
                }
            }
            offsetNew = worksheet.drawingObjects[iblock].Count;
            buffer = new byte[offsetNew - offsetOld];
            Array.Copy(oldstream, offsetOld, buffer, 0, buffer.Length);
            Bytes.AddRange(buffer);

            WriteStandardWidth(); //STANDARDWIDTH

            WriteMergedCells();//MERGEDCELLS

            //запись записей за ячейками до EOF
            if (worksheet.drawingObjects[iblock].Index == 0x99)
            {
                // An old STANDARDWIDTH and then an old MERGEDCELLS sitting right here are skipped,
                // since new ones were just written; they are checked only in that order.
                iblock++;
            }
            if (worksheet.drawingObjects[iblock].Index == 0xE5)
            {
                iblock++;
            }
            offsetOld = worksheet.drawingObjects[iblock].Count;

            // Copy the rest through the old EOF (0x0A); the +4 takes in EOF's 4-byte header, which
            // has no body, so this path needs no AppendEof.
            for (; worksheet.drawingObjects[iblock].Index != 0xA; iblock++)
            { }
            offsetNew = worksheet.drawingObjects[iblock].Count + 4;
            buffer = new byte[offsetNew - offsetOld];
            Array.Copy(oldstream, offsetOld, buffer, 0, buffer.Length);
            Bytes.AddRange(buffer);
            
            WriteIndexRecord(); //запись INDEX

            // A leading 0x5E record is written back with its 2 reserved zero bytes in front of
            // INDEX, then BOF is prepended before it.
            if (worksheet.drawingObjects[0].Index == 0x5E)
            {
                byte[] buff = new byte[6];
                buff[0] = (byte)0x5E;
                buff[2] = 2;
                PrependBytes(buff);
            }

            WriteBof((Bytescout.XLS.Constants.BIFFTYPE)0x10);

            return;

        }
      

      // In this path records are appended in stream order, except INDEX and BOF, which are put in
      // front afterwards.
      WriteColumnInfo();//запись COLINFO
      WriteDimensions();//запись DIMENSION
      WriteRowBlocks();//запись ячеек
      WriteViewOptions(worksheet);
      WriteStandardWidth(); //STANDARDWIDTH
      WriteMergedCells();//MERGEDCELLS
      WriteIndexRecord(); //запись INDEX
      WriteBof((Bytescout.XLS.Constants.BIFFTYPE)0x10);
        // Only this path appends EOF; the other one copies the old EOF from oldstream.
        AppendEof();
    }
        /// <summary>
        /// Writes one COLINFO (0x7D) record per run of adjacent columns sharing a format index and
        /// width, starting only at a column whose format is not 0x0F or whose width is not
        /// DefaultColumnWidth2. Columns 2 to 4 at width 3000 with format 0x0F give one record with
        /// first column 2 and last column 4.
        /// </summary>
        internal void WriteColumnInfo()
        {
            for (int i = 0; i < sheet.Columns.Count; i++)
            {
                //записывать только если задан формат или ширина колонки
                if (sheet.Columns[i].defaultFormatIndex != 0x0F || sheet.Columns[i].columnWidth != sheet.DefaultColumnWidth2)
                {
                    int index = i;
                    int next = i + 1;
                    while (next < sheet.Columns.Count && sheet.Columns[index].defaultFormatIndex == sheet.Columns[next].defaultFormatIndex && sheet.Columns[index].columnWidth == sheet.Columns[next].columnWidth)
                    { next++; }
                    // next now points at the run's last column; setting i to it makes the loop's
                    // i++ resume after the run.
                    next--;
                    i = next;
                    // 16 bytes: a 4-byte header, first and last column, width, format index, an
                    // option word at offset 12 and two trailing zero bytes.
                    byte[] buffer = new byte[16];
                    BitConverter.GetBytes((ushort)0x7D).CopyTo(buffer, 0);
                    BitConverter.GetBytes((ushort)12).CopyTo(buffer, 2);
                    BitConverter.GetBytes((ushort)index).CopyTo(buffer, 4);
                    BitConverter.GetBytes((ushort)next).CopyTo(buffer, 6);
                    BitConverter.GetBytes((ushort)sheet.Columns[index].columnWidth).CopyTo(buffer, 8);
                    BitConverter.GetBytes(sheet.Columns[index].defaultFormatIndex).CopyTo(buffer, 10);
                    // i equals next here, whose width matches the run's first column, so the 2
                    // option bit is set whenever the run's width is not the default.
                    if (sheet.Columns[i].columnWidth != sheet.DefaultColumnWidth2) BitConverter.GetBytes((ushort)2).CopyTo(buffer, 12);
                    AppendBytes(buffer);
                }

            }

        }
    /// <summary>
    /// Writes DIMENSION: first row and last row plus one as 32-bit values, then first column and
    /// last column plus one; a sheet with FirstRow -1 gets 0 in both row fields.
    /// </summary>
    internal void WriteDimensions()
    {
      byte[] buffer = new byte[18];
      BitConverter.GetBytes((ushort)0x200).CopyTo(buffer, 0);
      BitConverter.GetBytes((ushort)14).CopyTo(buffer, 2);
      if (sheet.FirstRow == -1)
      {
        BitConverter.GetBytes((UInt32)0).CopyTo(buffer, 4);
        BitConverter.GetBytes((UInt32)0).CopyTo(buffer, 8);
      }
      else
      {
        BitConverter.GetBytes((UInt32)sheet.FirstRow).CopyTo(buffer, 4);
        BitConverter.GetBytes((UInt32)(sheet.LastRow + 1)).CopyTo(buffer, 8);
      }
      BitConverter.GetBytes((ushort)sheet.FirstColumn).CopyTo(buffer, 12);
      BitConverter.GetBytes((ushort)sheet.LastColumn + 1).CopyTo(buffer, 14);
      BitConverter.GetBytes((ushort)0x0000).CopyTo(buffer, 16);
      AppendBytes(buffer);
    }
    /// <summary>
    /// Rows are emitted in blocks of 32 starting at FirstRow, so FirstRow 5 and LastRow 70 give
    /// blocks at 5, 37 and 69; a sheet with no rows writes no block and no DBCELL.
    /// </summary>
    internal void WriteRowBlocks()
    {

      if (sheet.FirstRowIndex >= 0 && sheet.FirstRow > -1)
      {
        for (int i = sheet.FirstRow; i <= sheet.LastRow; i += 32)
          WriteRowBlock(i);
      }
    }

      /// <summary>
      /// Writes one block: each non-empty row's ROW record first, then each such row's cell
      /// records, then the block's DBCELL.
      /// </summary>
      internal void WriteRowBlock(int index)
    {
      // Start of the block in Bytes; the DBCELL stores its distance back to here.
      int offset = Bytes.Count;

      List<ushort> cellOffsets = new List<ushort>();
      int i;
      for (i = index; i < index + 32 && i <= sheet.LastRow; i++)
      {
        // Only rows marked IsNotEmptySells get a ROW record and a DBCELL entry; other rows in the
        // block leave no trace.
        if (sheet.Rows[i].IsNotEmptySells)
          WriteRowInfo(i);
      }

      ushort rowOffset = 0;
      for (i = index; i < index + 32 && i <= sheet.LastRow; i++)
      {
        if (sheet.Rows[i].IsNotEmptySells)
        {
          // Each ROW record is 20 bytes, so the first entry is the distance from the block's
          // second ROW record to the first cell, and each later entry is the byte size of the
          // previous row's cells. With 3 rows (60 bytes) and rows of 30 and 25 cell bytes:
          // 60-20-0=40, then 90-20-40=30, then 115-20-70=25.
          cellOffsets.Add((ushort)(Bytes.Count - offset - 20 - rowOffset));
          rowOffset += cellOffsets[cellOffsets.Count - 1];
          for (int j = sheet.Rows[i].colMin; j <= sheet.Rows[i].colMax; j++)
          {

            if (sheet.Rows[i][j] != null)
            {
              // A cell is written if it has a value, or format flags other than 0x0F, or is a
              // formula with token bytes; && binds tighter than ||, so the formula test is one
              // clause.
              if (sheet.Cell(i,j).Value != null || sheet.Cell(i,j).defaultFlags !=  0x0F || sheet.Cell(i,j).cellType ==  Bytescout.XLS.Constants.CellType.FORMULA &&  sheet.Cell(i,j).formulaBytes != null)
              {
                switch (sheet.Rows[i][j].cellType)
                {
                    case (Bytescout.XLS.Constants.CellType)0x202:
                        break;
                    case Bytescout.XLS.Constants.CellType.BLANK:
                        // Two or more adjacent blanks go into one run record; the returned last
                        // column becomes j, so the loop's j++ continues after the run.
                        if (j < sheet.Rows[i].colMax && sheet.Rows[i][j + 1].cellType ==  Bytescout.XLS.Constants.CellType.BLANK)
                        {
                            j = WriteBlankRun(i, j);
                        }
                        else
                        {
                            WriteBlankCell(i, j);
                        }
                        break;
                    case  Bytescout.XLS.Constants.CellType.LABEL:
                        WriteSharedStringCell(i, j);
                        break;
                    case  Bytescout.XLS.Constants.CellType.NUMBER:
                    // RK cells are written as full 8-byte doubles, the same as NUMBER cells.
                    case  Bytescout.XLS.Constants.CellType.RK:
                        WriteNumberCell(i, j);
                        break;
                    case  Bytescout.XLS.Constants.CellType.BOOLERR:
                        WriteBoolErrCell(i, j);
                        break;
                    case  Bytescout.XLS.Constants.CellType.FORMULA:
                        WriteFormulaCell(i, j);
                        // A formula with a string result (type 0) is followed by its text record,
                        // placed after any table or array record WriteFormulaCell appended.
                        if ( sheet.Cell(i,j).formulaResultType == 0 &&  sheet.Cell(i,j).stringValue  != null)
                        {
                            WriteFormulaString(i, j);
                        }
                        break;
                }
              }
            }
          }
        }
      }
      // Size from the block's first ROW record up to its DBCELL.
      WriteRowBlockIndex((uint)(Bytes.Count - offset), cellOffsets);
    }

    /// <summary>
    /// Writes DBCELL (0xD7): a 32-bit offset back to the block start, then one 16-bit entry per
    /// non-empty row; one row gives a body of 6 and a 10-byte record.
    /// </summary>
    internal void WriteRowBlockIndex(uint offset, List<ushort> cellOffsets)
    {
      int length = 4 + cellOffsets.Count * 2;
      byte[] buffer = new byte[length + 4];
      BitConverter.GetBytes((ushort)0xD7).CopyTo(buffer, 0);
      BitConverter.GetBytes((ushort)length).CopyTo(buffer, 2);
      BitConverter.GetBytes(offset).CopyTo(buffer, 4);
      for (int i = 0; i < cellOffsets.Count; i++)
      {
        BitConverter.GetBytes(cellOffsets[i]).CopyTo(buffer, i * 2 + 8);
      }
      // Taken before appending, so the stored position is the DBCELL's own start.
      RowBlockOffsets.Add((int)Bytes.Count);
      AppendBytes(buffer);
    }

      /// <summary>
      /// Writes a 20-byte ROW record: row index, first column, last column plus one, height at
      /// offset 10, two zero words, an option word at 16 and the format index at 18.
      /// </summary>
      internal void WriteRowInfo(int index)
    {


      byte[] buffer = new byte[20];
      BitConverter.GetBytes((ushort)0x208).CopyTo(buffer, 0);
      BitConverter.GetBytes((ushort)16).CopyTo(buffer, 2);
      BitConverter.GetBytes((ushort)index).CopyTo(buffer, 4);
      BitConverter.GetBytes((ushort)sheet.Rows[index].colMin).CopyTo(buffer, 6);
      BitConverter.GetBytes((ushort)(sheet.Rows[index].colMax + 1)).CopyTo(buffer, 8);
      ushort options = 0;
      // A row with format 0x0F and the default height stores its height with the 0x8000 bit set.
      if (sheet.Rows[index].defaultFormatIndex ==  0x0F && sheet.Rows[index].rowHeight == sheet.DefaultRowHeight)
      {
        BitConverter.GetBytes((ushort)(sheet.Rows[index].rowHeight) | 0x8000).CopyTo(buffer, 10);
      }
      else
      {
          uint height;
          // Height of "!" in the row's font, rounded up; a row whose height equals this times the
          // workbook's standardWidth, or equals the default, gets no 0x40 option.
          height = (uint)Math.Ceiling((double)measureGraphics.MeasureString("!", sheet.Rows[index].Font).Height);
        if (sheet.Rows[index].rowHeight == sheet.DefaultRowHeight || (height) * (sheet.workBook.standardWidth) == sheet.Rows[index].rowHeight)
          BitConverter.GetBytes((ushort)sheet.Rows[index].rowHeight).CopyTo(buffer, 10);
        else
        {
          BitConverter.GetBytes((ushort)sheet.Rows[index].rowHeight).CopyTo(buffer, 10);
          options = 0x40;
        }
      }
      BitConverter.GetBytes((ushort)0x00).CopyTo(buffer, 12);
      BitConverter.GetBytes((ushort)0x00).CopyTo(buffer, 14);
      // The 0x80 bit of the option word is cleared when the format index is 0x0F and set
      // otherwise, combined with any 0x40 chosen above.
      if (sheet.Rows[index].defaultFormatIndex ==  0x0F)
      {
        BitConverter.GetBytes((ushort)((sheet.Rows[index].defaultWidth & 0xFF7F) | options)).CopyTo(buffer, 16);
        BitConverter.GetBytes(sheet.Rows[index].defaultFormatIndex).CopyTo(buffer, 18);
      }
      else
      {
        BitConverter.GetBytes((ushort)(sheet.Rows[index].defaultWidth | 0x80 | options)).CopyTo(buffer, 16);
        BitConverter.GetBytes(sheet.Rows[index].defaultFormatIndex).CopyTo(buffer, 18);
      }
      AppendBytes(buffer);
    }
    /// <summary>
    /// Builds INDEX (0x20B) after all row blocks: 16 bytes of fixed fields (zero, first row, last
    /// row plus one, zero) then one 32-bit DBCELL offset per block. With 3 blocks the body is 28
    /// bytes and the record 32.
    /// </summary>
    internal void WriteIndexRecord()
    {
      byte[] buffer;
      int length = 16 + (RowBlockOffsets.Count * 4);
      buffer = new byte[length + 4];
      BitConverter.GetBytes((ushort)0x20B).CopyTo(buffer, 0);
      BitConverter.GetBytes((ushort)length).CopyTo(buffer, 2);
      BitConverter.GetBytes(0).CopyTo(buffer, 4);
      BitConverter.GetBytes((UInt32)sheet.FirstRowIndex).CopyTo(buffer, 8);
      BitConverter.GetBytes((uint)(sheet.LastRowIndex + 1)).CopyTo(buffer, 12);
      BitConverter.GetBytes(0).CopyTo(buffer, 16);
      for (int i = 0; i < RowBlockOffsets.Count; i++)
      {

        // Row block offsets were recorded before INDEX is prepended and before BOF is written, so
        // each is shifted by the INDEX record size (buffer.Length), by 20 bytes for the BOF
        // record and by 6 bytes for a leading 0x5E record the constructor puts between them,
        // then made absolute with StreamOffset.
        BitConverter.GetBytes((uint)(StreamOffset + RowBlockOffsets[i] + buffer.Length + 20 + (sheet.drawingObjects.Count > 0 && sheet.drawingObjects[0].Index == 0x5E ? 6 : 0))).CopyTo(buffer, i * 4 + 20);
      }
      // Prepending places INDEX ahead of everything written so far, including any COLINFO records
      // or copied old bytes.
      PrependBytes(buffer);
    }

    /// <summary>
    /// Writes a single BLANK (0x201) record of row, column and format flags.
    /// </summary>
    internal void WriteBlankCell(int rindex, int index)
    {
      byte[] buffer = new byte[10];
      BitConverter.GetBytes((ushort)0x201).CopyTo(buffer, 0);
      BitConverter.GetBytes((ushort)6).CopyTo(buffer, 2);
      BitConverter.GetBytes((ushort)rindex).CopyTo(buffer, 4);
      BitConverter.GetBytes((ushort)index).CopyTo(buffer, 6);
      BitConverter.GetBytes(sheet.Rows[rindex][index].defaultFlags).CopyTo(buffer, 8);
      AppendBytes(buffer);
    }
    /// <summary>
    /// Collects the 2-byte format flags of each consecutive blank from index on, stopping at the
    /// first non-blank or past colMax, and writes one 0xBE record ending with the last blank
    /// column. Blanks at 3, 4 and 5 followed by a label at 6 give 6 bytes of flags, length 12 and
    /// last column 5, which is returned.
    /// </summary>
    internal int WriteBlankRun(int rindex, int index)
    {
      List<byte> xf = new List<byte>();
      int start = index;
      int maxCol = sheet.Rows[rindex].colMax;
      while (start <= maxCol)
      {
        if (sheet.Rows[rindex][start].cellType != Bytescout.XLS.Constants.CellType.BLANK)
          break;
        else
          xf.AddRange(BitConverter.GetBytes(sheet.Rows[rindex][start].defaultFlags));
        start++;
      }
      // The loop stops one past the run, so step back to its last column.
      start--;
      if (start > maxCol)
        start = maxCol;
      List<byte> buffer = new List<byte>();
      int length = 6 + xf.Count;
      buffer.AddRange(BitConverter.GetBytes((ushort)0xBE));
      buffer.AddRange(BitConverter.GetBytes((ushort)length));
      buffer.AddRange(BitConverter.GetBytes((ushort)rindex));
      buffer.AddRange(BitConverter.GetBytes((ushort)index));
      buffer.AddRange(xf.ToArray());
      buffer.AddRange(BitConverter.GetBytes((ushort)start));
      AppendBytes(buffer.ToArray());
      return start;
    }
    /// <summary>
    /// Two record forms: a 14-byte 0xFD record holding a 32-bit table index, or a 0x204 record
    /// holding the encoded text in place.
    /// </summary>
    internal void WriteSharedStringCell(int rindex, int index)
    {
      int sst = -1;
      // With no shared strings, sst stays -1 and every label is written inline.
      if (SharedStrings != null && SharedStrings.Count > 0 )
      {

        Bytescout.XLS.Records2.SharedStringEntry k;
          // Empty or null formatted text gives a plain-text key; otherwise the key also carries
          // font-run bytes built from the formatted text and the cell's font, so the same text
          // with other runs is a different key.
          if (sheet.Cell(rindex,index).ValueFormatted == "" || sheet.Cell(rindex,index).ValueFormatted == null)
          {
               k = new Bytescout.XLS.Records2.SharedStringEntry(sheet.Cell(rindex,index).stringValue);
          }
          else
          {
              byte[] d = RichTextStore.ToFontRunBytes(sheet.Cell(rindex,index).ValueFormatted, sheet.Cell(rindex,index).font);
              k = new Bytescout.XLS.Records2.SharedStringEntry(sheet.Cell(rindex,index).stringValue, d);
          }
         
        new Bytescout.XLS.Records2.StringKeyHasher();
        // Shared strings are looked up by the entry's text and runs; when not found, the cell falls
        // back to an inline LABEL record.
        sst = SharedStrings.IndexOfKey(k.Key);

      }
      if (sst >= 0)
      {
        byte[] buffer = new byte[14];
        BitConverter.GetBytes((ushort)0xFD).CopyTo(buffer, 0);
        BitConverter.GetBytes((ushort)10).CopyTo(buffer, 2);
        BitConverter.GetBytes((ushort)rindex).CopyTo(buffer, 4);
        BitConverter.GetBytes((ushort)index).CopyTo(buffer, 6);
        BitConverter.GetBytes( sheet.Cell(rindex,index).defaultFlags ).CopyTo(buffer, 8);
        BitConverter.GetBytes((uint)sst).CopyTo(buffer, 10);
        AppendBytes(buffer);
      }
      else
      {
        //обычная запись
        List<byte> buffer = new List<byte>();
        byte[] buff = Bytescout.XLS.Records2.CellValueEncoder.EncodeUnicode( sheet.Cell(rindex,index).stringValue );


        // Body is row, column and flags (6 bytes) plus the encoded string.
        int length = 6 + buff.Length;
        buffer.AddRange(BitConverter.GetBytes((ushort)0x204));
        buffer.AddRange(BitConverter.GetBytes((ushort)length));
        buffer.AddRange(BitConverter.GetBytes((ushort)rindex));
        buffer.AddRange(BitConverter.GetBytes((ushort)index));
        buffer.AddRange(BitConverter.GetBytes( sheet.Cell(rindex,index).defaultFlags ));
        buffer.AddRange(buff);
        AppendBytes(buffer.ToArray());
      }
    }

      internal void WriteNumberCell(int rindex, int index)
    {

      byte[] buffer = new byte[18];
      BitConverter.GetBytes((ushort)0x203).CopyTo(buffer, 0);
      BitConverter.GetBytes((ushort)14).CopyTo(buffer, 2);
      BitConverter.GetBytes((ushort)rindex).CopyTo(buffer, 4);
      BitConverter.GetBytes((ushort)index).CopyTo(buffer, 6);
      BitConverter.GetBytes(sheet.Rows[rindex][index].defaultFlags).CopyTo(buffer, 8);
      double value = Convert.ToDouble(sheet.Rows[rindex][index].Value);
      BitConverter.GetBytes((double)value).CopyTo(buffer, 10);
      AppendBytes(buffer);
    }
      /// <summary>
      /// Writes BOOLERR (0x205): byte 10 holds the bool as 0 or 1 or else the error code, and byte
      /// 11 is 0 for a bool, 1 for an error; any non-bool Value is written as an error.
      /// </summary>
      internal void WriteBoolErrCell(int rindex, int index)
    {
      byte[] buffer = new byte[12];
      BitConverter.GetBytes((ushort)0x205).CopyTo(buffer, 0);
      BitConverter.GetBytes((ushort)8).CopyTo(buffer, 2);
      BitConverter.GetBytes((ushort)rindex).CopyTo(buffer, 4);
      BitConverter.GetBytes((ushort)index).CopyTo(buffer, 6);
      BitConverter.GetBytes(sheet.Rows[rindex][index].defaultFlags).CopyTo(buffer, 8);
      if (sheet.Rows[rindex][index].Value is bool)
      {
        buffer[10] = (byte)((bool)sheet.Rows[rindex][index].Value ? 1 : 0);
        buffer[11] = 0;
      }
      else
      {
        buffer[10] = sheet.Rows[rindex][index].errorCode;
        buffer[11] = 1;
      }
      AppendBytes(buffer);
    }
   
      /// <summary>
      /// Writes FORMULA (0x06): row, column, flags, an 8-byte cached result at 10, storedIndex at
      /// 18, four zero bytes, then formulaBytes from offset 24; the body is 20 bytes plus the token
      /// bytes.
      /// </summary>
      internal void WriteFormulaCell(int rindex, int index)
    {
      int length = 20 + sheet.Cell(rindex,index).formulaBytes.Length;
      byte[] buffer = new byte[4 + length];
      BitConverter.GetBytes((ushort)0x06).CopyTo(buffer, 0);
      BitConverter.GetBytes((ushort)length).CopyTo(buffer, 2);
      BitConverter.GetBytes((ushort)rindex).CopyTo(buffer, 4);
      BitConverter.GetBytes((ushort)index).CopyTo(buffer, 6);
      BitConverter.GetBytes(sheet.Rows[rindex][index].defaultFlags).CopyTo(buffer, 8);
      // Non-number results put 0xFFFF in the top two bytes and a type code in the lowest: 0
      // string, 1 bool with its value landing in byte 12, 2 error with the code shifted into byte
      // 12, 3 alone. Type 5 stores the double itself; other types leave zeros.
      switch (sheet.Rows[rindex][index].formulaResultType)
      {
          case 0: BitConverter.GetBytes(0xffff000000000000).CopyTo(buffer, 10);
              break;
          case 1:
              ulong k;
              if ((bool) sheet.Rows[rindex][index].Value) k = 0xFFFF000000010001;
              else k = 0xFFFF000000000000 | 0x01;
              BitConverter.GetBytes(k).CopyTo(buffer, 10);
              break;
          case 2: ulong t = 0xFFFF000000000000 | 0x02 | ((ulong)sheet.Rows[rindex][index].errorCode << 16);
              BitConverter.GetBytes(t).CopyTo(buffer, 10);
              break;
          case 3: BitConverter.GetBytes(0xFFFF000000000003).CopyTo(buffer, 10);
              break;
          case 5: BitConverter.GetBytes((double)Convert.ToDouble(sheet.Rows[rindex][index].Value)).CopyTo(buffer, 10);
              break;
      }



      // storedIndex is written as a 16-bit word here; its bit 8 also decides below whether an
      // array record is looked for.
      BitConverter.GetBytes((ushort)sheet.Rows[rindex][index].storedIndex).CopyTo(buffer, 18);
      Array.Copy(sheet.Rows[rindex][index].formulaBytes, 0, buffer, 24, sheet.Rows[rindex][index].formulaBytes.Length);
      AppendBytes(buffer);

        //если есть массив перезаписываем

        ushort ptg = 2;
        // The first token is read at offset 2 of formulaBytes; for a 0x02 token, the table record
        // keyed "row,col" is appended only by the cell the token points to, so it appears once.
        if (sheet.Rows[rindex][index].formulaBytes[ptg] == 0x02)
        {
            FormulaTokens.TableToken referenceTablestructure = (FormulaTokens.TableToken)FormulaTokens.BiffToken.Create(sheet.Rows[rindex][index].formulaBytes, ptg);
            uint referenceTableRow = referenceTablestructure.Row;
            uint referenceTableColumn = referenceTablestructure.Col;
            if (sheet.tableOpMap.ContainsKey(referenceTableRow + "," + referenceTableColumn) && (rindex == referenceTableRow) && (index == referenceTableColumn))
            {
                byte[] buff = sheet.tableOpMap[referenceTableRow + "," + referenceTableColumn].GetRecordBytes();
                AppendBytes(buff);
            }
        }
        else if ((sheet.Rows[rindex][index].storedIndex & 8) != 8)
        {
            // With bit 8 of storedIndex clear and a 0x01 first token, the array record keyed
            // "row,col" is likewise appended only for the cell the token names.
            if (sheet.Rows[rindex][index].formulaBytes[ptg] == 0x01)
            {
                //проверить не express ли это массив
                FormulaTokens.ExpToken expressTablestructure = (FormulaTokens.ExpToken)FormulaTokens.BiffToken.Create(sheet.Rows[rindex][index].formulaBytes, ptg);
                uint expressTableRow = expressTablestructure.Row;
                uint expressTableColumn = expressTablestructure.Col;
                if (sheet.arrayFormulaMap.ContainsKey(expressTableRow + "," + expressTableColumn) && (rindex == expressTableRow) && (index == expressTableColumn))
                {
                    byte[] buff = sheet.arrayFormulaMap[expressTableRow + "," + expressTableColumn].GetRecordBytes();
                    AppendBytes(buff);
                }
            }
        }
    }

    
      /// <summary>
      /// Writes the 0x207 record carrying a formula's string result; its length is just the encoded
      /// string.
      /// </summary>
      internal void WriteFormulaString(int rindex, int index)
    {
      List<byte> buffer = new List<byte>();
      byte[] bbuff = Bytescout.XLS.Records2.CellValueEncoder.EncodeUnicode( sheet.Cell(rindex,index).stringValue );
      buffer.AddRange(BitConverter.GetBytes((ushort)0x0207));
      buffer.AddRange(BitConverter.GetBytes((ushort)bbuff.Length));
      buffer.AddRange(bbuff);
      AppendBytes(buffer.ToArray());
    }
    /// <summary>
    /// Writes WINDOW2 (0x23E) with an 18-byte body: the sheet's option word, two zero words, the
    /// value 0x40 at offset 10, and zeros after.
    /// </summary>
    internal void WriteViewOptions(Bytescout.XLS.Worksheet a)
    {
      const int length = 18;
      byte[] buffer = new byte[length + 4];
      BitConverter.GetBytes((ushort)0x23E).CopyTo(buffer, 0);
      BitConverter.GetBytes((ushort)length).CopyTo(buffer, 2);
      ushort options = a.ViewOptions.options;
      BitConverter.GetBytes(options).CopyTo(buffer, 4);
      BitConverter.GetBytes((ushort)0x00).CopyTo(buffer, 6);
      BitConverter.GetBytes((ushort)0x00).CopyTo(buffer, 8);
      ushort t = 0x40;
      BitConverter.GetBytes(t).CopyTo(buffer, 10);
      AppendBytes(buffer);
    }
    /// <summary>
    /// Writes STANDARDWIDTH (0x99) with DefaultColumnWidth2 cut to 16 bits.
    /// </summary>
    internal void WriteStandardWidth()
    {
      byte[] buffer = new byte[6];
      BitConverter.GetBytes((ushort)0x99).CopyTo(buffer, 0);
      BitConverter.GetBytes((ushort)2).CopyTo(buffer, 2);
        BitConverter.GetBytes((ushort) sheet.DefaultColumnWidth2).CopyTo(buffer, 4);
      AppendBytes(buffer);
    }
    /// <summary>
    /// Splits merged ranges into MERGEDCELLS records of at most 1027 ranges each, 8 bytes per range
    /// (first row, last row, first column, last column). 2100 ranges give records of 1027, 1027 and
    /// 46; no ranges give no record.
    /// </summary>
    internal void WriteMergedCells()
    {
     
      for (int i = 0; i < Math.Ceiling((double)sheet.mergedRanges.Count / 1027); i++)
      {
        int hits = (sheet.mergedRanges.Count - i * 1027);
        if (hits > 1027)
          hits = 1027;
        byte[] buffer = new byte[6 + (hits * 8)];
        BitConverter.GetBytes((ushort)0xE5).CopyTo(buffer, 0);
        BitConverter.GetBytes((ushort)(2 + hits * 8)).CopyTo(buffer, 2);
        BitConverter.GetBytes((ushort)(hits)).CopyTo(buffer, 4);
        for (int k = 0; k < hits; k++)
        {
          int v = i * 1027 + k;
          BitConverter.GetBytes((ushort)sheet.mergedRanges[v].FirstRow).CopyTo(buffer, 6 + k * 8);
          BitConverter.GetBytes((ushort)sheet.mergedRanges[v].LastRow).CopyTo(buffer, 8 + k * 8);
          BitConverter.GetBytes((ushort)sheet.mergedRanges[v].FirstColumn).CopyTo(buffer, 10 + k * 8);
          BitConverter.GetBytes((ushort)sheet.mergedRanges[v].LastColumn).CopyTo(buffer, 12 + k * 8);
        }
        AppendBytes(buffer);
      }
    }
  }
}

namespace Ionic.Utils.Zip
{
  /// <summary>
  /// Table-driven CRC-32 with the reflected polynomial 0xEDB88320; the bytes "123456789" give
  /// 0xCBF43926.
  /// </summary>
  public class CRC32
  {
    private UInt32[] crc32Table;
    /// <summary>
    /// Bytes read by the latest call; reset at the start of each call.
    /// </summary>
    private int _TotalBytesRead = 0;
    private const int BUFFER_SIZE = 8192;

    public int TotalBytesRead
    {
      get
      {
        return _TotalBytesRead;
      }
    }
    public UInt32 GetCrc32(System.IO.Stream input)
    {
      return GetCrc32AndCopy(input, null);
    }
    /// <summary>
    /// Reads input in 8192-byte chunks until Read returns 0, copies each chunk to output when
    /// output is not null, and folds every byte into a register that starts at 0xFFFFFFFF; the
    /// result is its complement, so an empty stream gives 0.
    /// </summary>
    public UInt32 GetCrc32AndCopy(System.IO.Stream input, System.IO.Stream output)
    {

      UInt32 crc32Result = 0xFFFFFFFF;

      byte[] buffer = new byte[BUFFER_SIZE];
      int readSize = BUFFER_SIZE;
      _TotalBytesRead = 0;

      int count = input.Read(buffer, 0, readSize);
      if (output != null) output.Write(buffer, 0, count);
      _TotalBytesRead += count;
      while (count > 0)
      {
        for (int i = 0; i < count; i++)
        {
          // The register's low byte XOR the input byte picks the table entry, which is XORed into
          // the register shifted right by 8.
          crc32Result = ((crc32Result) >> 8) ^ crc32Table[(buffer[i]) ^ ((crc32Result) & 0x000000FF)];
        }
        count = input.Read(buffer, 0, readSize);
        if (output != null) output.Write(buffer, 0, count);
        _TotalBytesRead += count;
      }

      return ~crc32Result;
    }
    /// <summary>
    /// Each of the 256 entries is its index put through eight shift-and-conditional-XOR steps, so
    /// one lookup does the work of eight bit steps.
    /// </summary>
    public CRC32()
    {
      UInt32 dwPolynomial = 0xEDB88320;
      UInt32 i, j;

      crc32Table = new UInt32[256];

      UInt32 dwCrc;
      for (i = 0; i < 256; i++)
      {
        dwCrc = i;
        for (j = 8; j > 0; j--)
        {
          if ((dwCrc & 1) == 1)
          {
            dwCrc = (dwCrc >> 1) ^ dwPolynomial;
          }
          else
          {
            dwCrc >>= 1;
          }
        }
        crc32Table[i] = dwCrc;
      }
    }
  }
}
