using System;
using System.IO;
using Bytescout.XLS.BaseClasses;
using Bytescout.XLS.Constants;
using Bytescout.MSCompoundFile;
using App.Csv;
using App.Ods;
using App.Xlsx;

namespace Bytescout.XLS
{
    /// <summary>
    /// Provides a class that encapsulates the Excel Document.
    /// This is the main access point class used to manage the contents of the spreadsheet.
    /// </summary>
    public class XLSDocument : IDisposable
    {

        #region Private members

        /// <summary>
        /// Set for the temp-file cache or by SaveAs. Dispose, Close and the finalizer close it, and
        /// delete its file when DelFile is set.
        /// </summary>
        private FileStream FStream;
        private CacheType Ctype;
        /// <summary>
        /// True only when FStream is a temp copy made by a constructor.
        /// </summary>
        private Boolean DelFile;
        internal XLSCompoundFile compoundFile;
        internal XLSWorkBook currentWorkBook;
        #endregion

        #region Constructors

        /// <summary>
        /// Constructs a new Workbook in memory from which new worksheets can be created
        /// </summary>
        public XLSDocument()
        {
            currentWorkBook = new XLSWorkBook();
        }
        /// <summary>
        /// Creates a representation of an Excel Document, based on a supplied filename.
        /// Defaults to a in memory cache.
        /// </summary>
        /// <param name="FileName">The string containing the file location.</param>
        public XLSDocument(String FileName)
            : this(FileName, CacheType.InMemory)
        {
        }
        /// <summary>
        /// Creates a representation of an Excel Document, based on a supplied filename.
        /// </summary>
        /// <param name="FileName">The string containing the file location.</param>
        /// <param name="Cache">Type of cache to be used</param>
        public XLSDocument(String FileName, CacheType Cache)
        {

            // Only the constructors read Ctype, so the cache type takes effect only here.
            Ctype = Cache;
            Boolean CopyFirst = true;
            if (File.Exists(FileName))
            {
                FileStream F_Stream;
                F_Stream = new FileStream(FileName, FileMode.Open, FileAccess.Read);
                Byte[] Sig = new Byte[8];
                // The first 8 bytes decide which reader is used.
                F_Stream.Read(Sig, 0, 8);
                // The first four bytes are read little-endian. The reader is then chosen by
                // extension alone; with this signature and any other extension nothing is loaded
                // and currentWorkBook stays null.
                if (BitConverter.ToUInt32(Sig, 0) == 0x04034B50)
                {
                    String s_Ext = Path.GetExtension(FileName).ToLower();
                    if (s_Ext == ".xlsx")
                    {
                        XlsxWorkbookReader myXlsx = new XlsxWorkbookReader(F_Stream);
                        currentWorkBook = myXlsx.ReadWorkbook();
                    }
                    else if (s_Ext == ".ods")
                    {
                        OdsReader myOds = new OdsReader(F_Stream);
                        currentWorkBook = myOds.ReadWorkbook();
                    }
                }
                else if (BitConverter.ToUInt64(Sig, 0) == 0xE11AB1A1E011CFD0)
                {

                    // Copying means the compound file works on its own copy and never writes to
                    // the original file.
                    if (CopyFirst)
                    {
                        if (Ctype == CacheType.InMemory)
                        {
                            // Both handles are read-only with the default read sharing, so this
                            // second open succeeds while F_Stream is still open.
                            FileStream tempStream = new FileStream(FileName, FileMode.Open, FileAccess.Read);
                            Byte[] oByte;
                            oByte = new Byte[tempStream.Length];

                            tempStream.Read(oByte, 0, (Int32)tempStream.Length);

                            MemoryStream writeStream = new MemoryStream();
                            writeStream.Write(oByte, 0, oByte.Length);

                            this.compoundFile = new XLSCompoundFile(writeStream, false);
                            tempStream.Close();
                        }
                        else
                        {
                            // The temp copy is opened read-write. Because DelFile is set, it is
                            // deleted on Dispose or Close.
                            String TepmName = Path.GetTempFileName();
                            File.Copy(FileName, TepmName, true);
                            FStream = new FileStream(TepmName, FileMode.Open, FileAccess.ReadWrite);
                            this.DelFile = true;
                            this.compoundFile = new XLSCompoundFile(FStream, false);
                        }
                    }
                    else
                    {
                        FStream = new FileStream(FileName, FileMode.Open, FileAccess.Read);
                        this.compoundFile = new XLSCompoundFile(FStream, false);
                    }
                    currentWorkBook = compoundFile.ReadWorkbook();
                    if (!CopyFirst)
                        FStream.Close();
                }
                else if (Path.GetExtension(FileName).ToLower() == ".csv")
                {
                    // CSV is chosen by extension only, after both signature checks fail. The
                    // reader opens the file by name on its own.
                    CsvReader myCsv = new CsvReader(FileName);
                    currentWorkBook = myCsv.ReadWorkbook();
                }
                // F_Stream is closed on every branch that reaches here.
                F_Stream.Close();
            }
            else
            {
                // A missing file throws a plain Exception, not FileNotFoundException.
                throw new Exception("File not found");
            }

        }
        /// <summary>
        /// Creates a representation of an Excel Document, based on a supplied stream.
        /// Defaults to a in memory cache.
        /// </summary>
        /// <param name="AStream">The Stream containing an Excel Document.</param>
        public XLSDocument(Stream AStream)
            : this(AStream, CacheType.InMemory)
        {
        }
        /// <summary>
        /// Creates a representation of an Excel Document, based on a supplied stream.
        /// </summary>
        /// <param name="AStream">The Stream containing an Excel Document.</param>
        /// <param name="Cache">Type of cache to be used</param>
        public XLSDocument(Stream AStream, CacheType Cache)
        {
            Ctype = Cache;
            Boolean CopyFirst = true;
            // The stream must be seekable. It is rewound before and after reading the signature,
            // so the readers see it from the start.
            AStream.Seek(0, SeekOrigin.Begin);
            Byte[] Sig = new Byte[8];
            AStream.Read(Sig, 0, 8);
            AStream.Seek(0, SeekOrigin.Begin);
            if (BitConverter.ToUInt64(Sig, 0) == 0xE11AB1A1E011CFD0)
            {
                if (CopyFirst)
                {
                    // The whole stream is copied into one array, so its length must fit in Int32.
                    Byte[] InBytes = new Byte[AStream.Length];
                    AStream.Read(InBytes, 0, (Int32)AStream.Length);
                    if (Ctype == CacheType.InMemory)
                    {
                        MemoryStream writeStream = new MemoryStream();
                        writeStream.Write(InBytes, 0, InBytes.Length);
                        this.compoundFile = new XLSCompoundFile(writeStream, false);
                    }
                    else
                    {
                        // GetTempFileName creates the empty file, which is why FileMode.Open
                        // succeeds. After writing, FStream is positioned at its end.
                        FStream = new FileStream(Path.GetTempFileName(), FileMode.Open, FileAccess.ReadWrite);
                        FStream.Write(InBytes, 0, (Int32)AStream.Length);
                        DelFile = true;
                        this.compoundFile = new XLSCompoundFile(FStream, false);
                    }
                }
                else
                {
                    this.compoundFile = new XLSCompoundFile(AStream, false);
                }
                currentWorkBook = compoundFile.ReadWorkbook();
            }
            else if (BitConverter.ToUInt32(Sig, 0) == 0x04034B50)
            {
                // Both the xlsx and ods readers are tried for this signature. Any exception from
                // the xlsx reader falls back to the ods reader on the same stream.
                try
                {
                    XlsxWorkbookReader myXlsx = new XlsxWorkbookReader(AStream);
                    currentWorkBook = myXlsx.ReadWorkbook();
                }
                catch
                {
                    AStream.Seek(0, SeekOrigin.Begin);
                    OdsReader myOds = new OdsReader(AStream);
                    currentWorkBook = myOds.ReadWorkbook();
                }
            }
            else
            {
                throw new Exception("Stream formfn is not xls, xlsx or ods");
            }
        }
        /// <summary>
        /// Creates a representation of an Excel Document, based on a supplied stream, and stream type.
        /// Defaults to a in memory cache.
        /// </summary>
        /// <param name="AStream">The Stream containing an Excel Document.</param>
        /// <param name="SType">The type of Excel file contained in the stream</param>
        public XLSDocument(Stream AStream, StreamType SType)
            : this(AStream, SType, CacheType.InMemory)
        {
        }
        /// <summary>
        /// Creates a representation of an Excel Document, based on a supplied stream, and stream type.
        /// </summary>
        /// <param name="AStream">The Stream containing an Excel Document.</param>
        /// <param name="SType">The type of Excel file contained in the stream</param>
        /// <param name="Cache">Type of cache to be used</param>
        public XLSDocument(Stream AStream, StreamType SType, CacheType Cache)
        {
            // The caller's StreamType picks the reader with no signature check. A value matching
            // no case leaves currentWorkBook null.
            Ctype = Cache;
            Boolean CopyFirst = true;
            AStream.Seek(0, SeekOrigin.Begin);
            switch (SType)
            {
                case StreamType.CSV:
                    CsvReader myCsv = new CsvReader(AStream);
                    currentWorkBook = myCsv.ReadWorkbook();
                    break;
                case StreamType.ODS:
                    OdsReader myOds = new OdsReader(AStream);
                    currentWorkBook = myOds.ReadWorkbook();
                    break;
                case StreamType.XLSX:
                    XlsxWorkbookReader myXlsx = new XlsxWorkbookReader(AStream);
                    currentWorkBook = myXlsx.ReadWorkbook();
                    break;
                case StreamType.XLS:
                    if (CopyFirst)
                    {
                        Byte[] InBytes = new Byte[AStream.Length];
                        AStream.Read(InBytes, 0, (Int32)AStream.Length);
                        if (Ctype == CacheType.InMemory)
                        {
                            MemoryStream writeStream = new MemoryStream();
                            writeStream.Write(InBytes, 0, InBytes.Length);
                            this.compoundFile = new XLSCompoundFile(writeStream, false);
                        }
                        else
                        {
                            FStream = new FileStream(Path.GetTempFileName(), FileMode.Open, FileAccess.ReadWrite);
                            FStream.Write(InBytes, 0, (Int32)AStream.Length);
                            this.DelFile = true;
                            this.compoundFile = new XLSCompoundFile(FStream, false);
                        }
                    }
                    else
                    {
                        this.compoundFile = new XLSCompoundFile(AStream, false);
                    }
                    currentWorkBook = compoundFile.ReadWorkbook();
                    break;
            }
        }

        #endregion

        #region Public API

        /// <summary>
        /// Saves the document to a supplied filename.
        /// </summary>
        /// <param name="FileName">The name of the document to create.</param>
        public void SaveAs(String FileName)
        {
            // With no compound file, the document is new or was read from xlsx, ods or csv. A
            // fresh compound file is created over the new file, and FStream stays open until
            // Dispose or Close. After this, compoundFile is set, so the next save takes the other
            // branch.
            if (this.compoundFile == null)
            {
                // CreateNew throws if the file already exists.
                FStream = new FileStream(FileName, FileMode.CreateNew, FileAccess.ReadWrite);
                this.compoundFile = new XLSCompoundFile(FStream, true);
                compoundFile.WriteWorkbookEntries(currentWorkBook);
            }
            else
            {
                FileStream SaveStream = new FileStream(FileName, FileMode.CreateNew, FileAccess.ReadWrite);
                this.compoundFile.SaveWorkbook(SaveStream, currentWorkBook);
                SaveStream.Close();
            }
        }

        /// <summary>
        /// Saves the entire xls file (Use only in case you don't use any of the Excel Components)
        /// </summary>
        /// <param name="AStream">The Stream containing the Excel Document to save.</param>
        public void SaveToStream(Stream AStream)
        {
            if (this.compoundFile == null)
            {
                // The caller's stream becomes the compound file's stream and is not closed here.
                // The next save takes the other branch.
                this.compoundFile = new XLSCompoundFile(AStream, true);
                compoundFile.WriteWorkbookEntries(currentWorkBook);
            }
            else
            {
                // The stream is truncated first, so it must be seekable and writable, and its old
                // content is lost.
                AStream.SetLength(0);
                this.compoundFile.SaveWorkbook(AStream, currentWorkBook);
                AStream.Flush();
            }
        }

        /// <summary>
        /// Gets/Sets all the work sheets in the current document.
        /// </summary>
        public XLSWorkBook WorkBook
        {
            get
            {
                // Creates an empty workbook on first use, so this getter never returns null.
                if (currentWorkBook == null)
                {
                    currentWorkBook = new XLSWorkBook();
                }
                return currentWorkBook;
            }
            set
            {
                currentWorkBook = value;
            }
        }
        /// <summary>
        /// Accessor function to get a object representation of a worksheet based on its index within the document.
        /// </summary>
        /// <param name="Index">The index (starts at zero) of the spread sheet to access.</param>
        /// <returns>An initialised and indexed object representing a spreadsheet within  the document.</returns>
        public Worksheet Worksheet(int Index)
        {
            // Reads the field directly, so unlike WorkBook it creates no empty workbook.
            return currentWorkBook.Worksheets[Index];
        }

        /// <summary>
        /// Enumeration for setting type of cache to be used
        /// </summary>
        public CacheType Cache
        {
            set
            {
                Ctype = value;
            }
        }

        /// <summary>
        /// Destructor for XLSDocument
        /// </summary>
        ~XLSDocument()
        {
            if (FStream != null)
            {

                FStream.Close();
                // The file is deleted only after its stream is closed, since Windows does not
                // delete a file with an open handle. Name stays readable after Close.
                if (DelFile)
                    File.Delete(FStream.Name);
                FStream.Dispose();
            }
        }

        /// <summary>
        /// Implemented so that you can call Dispose
        /// </summary>
        public void Dispose()
        {
            if (FStream != null)
            {
                FStream.Close();
                if (DelFile)
                    File.Delete(FStream.Name);
                FStream.Dispose();
            }
        }

        /// <summary>
        /// Closes the excel document
        /// </summary>
        public void Close()
        {
            if (FStream != null)
            {

                FStream.Close();
                if (DelFile)
                    File.Delete(FStream.Name);
            }
        }

        #endregion

    }
}
