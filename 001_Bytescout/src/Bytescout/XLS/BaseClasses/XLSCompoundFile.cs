/*
 * Bridges a compound file and the workbook model: reading parses the directory, locates the
 * workbook stream, hands its sector chain to a WorkbookBuilder and then fills the workbook
 * properties from the summary information stream. Saving serializes the workbook through the same
 * builder and either lays out a fresh two-entry directory for a new file, or overwrites the
 * workbook entry's data in the existing directory and updates or adds the summary entry. The
 * builder is kept in a field, so one created while reading is reused when writing, and each write
 * path creates one if none exists yet.
 */
using System;
using System.IO;
using Bytescout.MSCompoundFile;
using Bytescout.XLS.Constants;
using BiffExport;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace Bytescout.XLS.BaseClasses
{
    #region XLSCompoundFile
    /// <summary>
    /// Reads and writes the Excel workbook stream and the summary information
    /// stream of a compound file. Files of Excel 7 (Office 95) and earlier are rejected.
    /// </summary>
    public class XLSCompoundFile : Bytescout.MSCompoundFile.CompoundFile
    {
        /// <summary>
        /// Directory entry of the workbook stream found by the last CreateWorkbookStream call.
        /// </summary>
        CompoundFile.DirectoryEntry _stream ;
        /// <summary>
        /// Builder shared across calls: the read path sets it, and the write paths create an empty
        /// one only while it is still null.
        /// </summary>
        WorkbookBuilder _stream_excel;

        internal XLSCompoundFile( Stream st, bool readOnly ) : base( st, readOnly )
        {

        }

        /// <summary>
        /// Read must run first because the workbook entry lookup and the sector tables used below
        /// come from the parsed directory.
        /// </summary>
        internal XLSWorkBook ReadWorkbook()
        {
            this.Read();

            this._stream_excel = this.CreateWorkbookStream();

            XLSWorkBook wbk = this._stream_excel.ReadWorkbook();

            
            this.LoadSummaryInformation( wbk);

            return wbk;
        }
        
        internal void WriteWorkbookEntries( XLSWorkBook workbook)
        {
           if(this._stream_excel == null)
			{
				this._stream_excel = new WorkbookBuilder();
			}

            if (this.IsNewFile)
            {

                this._stream_excel.WriteWorkbook(workbook);

                if (this.Entries == null)
                    this.Entries = new CompoundFile.DirectoryTree();

                int index1 = this.Entries.AddEntry(this._stream_excel, "Workbook", STGTY.STGTY_STREAM);
                this.Entries.entries[index1].EntryColor = DECOLOR.DECOLOR_BLACK;

                int index = this.Entries.AddEntry(new CompoundFile.PropertySetStream(workbook.Properties), "\x0005SummaryInformation", STGTY.STGTY_STREAM);
                this.Entries.entries[index].EntryColor = DECOLOR.DECOLOR_BLACK;
                
                // In compound files the root entry is id 0, so these literal ids assume Workbook
                // got index 1 and the summary entry index 2; the root's child becomes the summary
                // entry, with Workbook as its left sibling.
                this.Entries.entries[index].LeftSiblingSid = 1;
                this.Entries.RootEntry.ChildSid = 2;
                this.WriteNewFile(this.fileBuffer);

            }
            else
            {
			    this._stream_excel.WriteWorkbook( workbook);
               
                // An existing file keeps its directory; only the workbook entry's data is replaced
                // with the freshly serialized bytes.
                this.FindWorkbookEntry().WriteData( this._stream_excel.writer.ToBytes());
                this.WriteNewFile(this.fileBuffer);
            }
        }

        /// <summary>
        /// Unlike WriteWorkbookEntries, this sends the result to the given stream rather than to
        /// the file buffer.
        /// </summary>
        internal void SaveWorkbook( Stream output, XLSWorkBook workbook)
        {
            if(this._stream_excel == null)
            {
                this._stream_excel = new WorkbookBuilder();
            }

            if (this.IsNewFile)
            {
                this._stream_excel.WriteWorkbook(workbook);

                // Each save of a new file starts from an empty directory, so the entry ids set
                // below hold and an earlier save's entries are not kept beside the new ones.
                this.Entries = new CompoundFile.DirectoryTree();

                int bookIndex = this.Entries.AddEntry(this._stream_excel, "Workbook", STGTY.STGTY_STREAM);
                this.Entries.entries[bookIndex].EntryColor = DECOLOR.DECOLOR_BLACK;

                int infoIndex = this.Entries.AddEntry(new CompoundFile.PropertySetStream(workbook.Properties), "\x0005SummaryInformation", STGTY.STGTY_STREAM);
                this.Entries.entries[infoIndex].EntryColor = DECOLOR.DECOLOR_BLACK;

                this.Entries.entries[infoIndex].LeftSiblingSid = 1;
                this.Entries.RootEntry.ChildSid = 2;
                this.WriteNewFile(output);
                return;
            }

            this._stream_excel.WriteWorkbook( workbook);
            this.FindWorkbookEntry().WriteData( this._stream_excel.writer.ToBytes());

            // Summary information is refreshed in place when present; otherwise a new entry is
            // created and linked into the root's sibling tree.
            CompoundFile.DirectoryEntry sinfo = this.Entries.SummaryInformation;

            if(sinfo != null)
            {
                sinfo.SummaryInformationStruct = new CompoundFile.PropertySetStream( workbook.Properties);
            }
            else
            {
                int index = this.Entries.AddEntry(new CompoundFile.PropertySetStream(workbook.Properties), "\x0005SummaryInformation", STGTY.STGTY_STREAM);
                this.Entries.entries[index].EntryColor = DECOLOR.DECOLOR_BLACK;

                // Siblings are ordered by name length, then by upper-case name, so the new entry is
                // hung where a search for its name ends.
                string name = this.Entries.entries[index].EntryName.ToUpperInvariant();
                int leaf = (int)this.Entries.RootEntry.ChildSid;
                while(true)
                {
                    CompoundFile.DirectoryEntry node = this.Entries.entries[leaf];
                    // Example: comparing the 19-character summary name with "Workbook" (8
                    // characters), the shorter node sends the walk right; only equal lengths fall
                    // back to the ordinal upper-case comparison.
                    bool right = node.EntryName.Length != name.Length ? node.EntryName.Length < name.Length : string.CompareOrdinal(node.EntryName.ToUpperInvariant(), name) < 0;
                    uint next = right ? node.RightSiblingSid : node.LeftSiblingSid;
                    // 0xFFFFFFFF marks an empty sibling slot, where the new entry is attached as a
                    // leaf.
                    if(next == 0xFFFFFFFF)
                    {
                        if(right) node.RightSiblingSid = (uint)index;
                        else node.LeftSiblingSid = (uint)index;
                        break;
                    }
                    leaf = (int)next;
                }
            }
            this.WriteToFile2(output);
        }

        internal WorkbookBuilder CreateWorkbookStream()
        {
			
            this._stream = this.FindWorkbookEntry();

            WorkbookBuilder stream_excel;
            // Streams below the header's cutoff live in the mini stream and are followed through
            // the mini tables with mini sectors; with a cutoff of 4096, a 3000-byte workbook takes
            // this branch while a 5000-byte one uses the main FAT.
            if(this._stream.StreamSize < this.HeaderBlock.MiniStreamCutoff)
            {
                stream_excel = new WorkbookBuilder( this.MiniSAT, this.MiniFAT, this.HeaderBlock.MiniSectorSize, this._stream.StreamFirstSector);
            }
            else
            {
                stream_excel = new WorkbookBuilder( this.fileBuffer, this.FAT, this.HeaderBlock.SectorSize, this._stream.StreamFirstSector);
            }

            return stream_excel;
        }

        internal void LoadSummaryInformation( XLSWorkBook workbook)
        {
            CompoundFile.DirectoryEntry summaryinformationentry = this.Entries.FindEntry("\x0005SummaryInformation");
            // Without a summary entry the workbook's Properties are left as they were.
            if(summaryinformationentry != null)
            {
                CompoundFile.PropertySetStream stream;
                if(summaryinformationentry.StreamSize < this.HeaderBlock.MiniStreamCutoff)
                {
                    stream = new CompoundFile.PropertySetStream( this.MiniSAT, this.MiniFAT, this.HeaderBlock.MiniSectorSize, summaryinformationentry.StreamFirstSector);
                }
                else
                {
                    stream = new CompoundFile.PropertySetStream( this.fileBuffer, this.FAT, this.HeaderBlock.SectorSize, summaryinformationentry.StreamFirstSector);
                }

                workbook.Properties = stream.GetXLSSummaryInformationStruct();
            }
        }

		/// <summary>
		/// Tries "Workbook", then "WORKBOOK", then "Book", and each failure throws a different
		/// exception type: XLSException for a Book-only file, FileNotFoundException when none
		/// exists, FormatException when the entry found is not a stream.
		/// </summary>
		internal CompoundFile.DirectoryEntry FindWorkbookEntry()
        {
            CompoundFile.DirectoryEntry wbk = this.Entries.FindEntry("Workbook");

            if(wbk == null)
            {
                wbk = this.Entries.FindEntry("WORKBOOK");
            }

            if(wbk == null)
            {
                wbk = this.Entries.FindEntry("Book");

                if(wbk != null)
				{
					 throw new XLSException("File format of Excel 7 (Office 95) and earlier is not supported");
				}

            }

			if(wbk == null)
			{
				throw new FileNotFoundException("Oops! Neither stream 'Workbook' was found in file");
			}

			if(wbk.EntryType != STGTY.STGTY_STREAM)
			{
				throw new FormatException("Oops! Workbook directory entry is not a Stream");
			}
 	

            return wbk;
        }
        
        
       
    }
    #endregion
}
