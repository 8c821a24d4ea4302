/*
 * Wraps one BIFF record inside a shared byte buffer. Each record starts with a 2-byte type id and
 * a 2-byte body length, followed by the body. Create reads the type id at a given offset and
 * builds the matching subclass, or a plain BiffRecord for any type it does not list. The
 * subclasses expose their fields as typed reads at fixed body offsets. Every Read and Write helper
 * takes an offset relative to the body, and writes change the shared buffer in place.
 */
using System;
using System.Text;
using Bytescout.XLS.Constants;

namespace Bytescout.XLS.Records2
{
	internal class BiffRecord
	{
		protected byte[] buffer;

		/// <summary>
		/// Index of the body's first byte, which is the record start plus 4. The parameterless
		/// constructor leaves buffer null.
		/// </summary>
		protected int bodyOffset;

		protected BiffRecord()
		{
			bodyOffset = 4;
		}

		protected BiffRecord(byte[] s) : this(s, 0)
		{
		}

		/// <summary>
		/// t is the record's start within s. The first check makes sure the 4-byte header fits.
		/// buffer and bodyOffset are set before the second check because Size reads the stated
		/// length through them. For example, with t=10 and a stated length of 8, s needs at least
		/// 22 bytes and the body begins at 14.
		/// </summary>
		protected BiffRecord(byte[] s, uint t)
		{
			if((long)s.Length - (long)(ulong)t < (long)4)
			{
				throw new System.IO.InvalidDataException("Oops! Buffer size is less than minimum BIFF record size");
			}
			buffer = s;
			bodyOffset = 4 + (int)t;
			if(s.Length < (long)(ulong)t + Size)
			{
				throw new System.IO.InvalidDataException("Oops! Buffer size is less than entry length.");
			}
		}

		public static BiffRecord Create(byte[] s, uint t)
		{
			// The type id is the first 16 bits at t, read by BitConverter in the machine's byte
			// order.
			uint u = BitConverter.ToUInt16(s, (int) (t));
			BIFFRECORDTYPE v = (BIFFRECORDTYPE)(ushort)u;
			switch (v)
			{
			case BIFFRECORDTYPE.BOF:
				return new BofRecord(s, t);
			case BIFFRECORDTYPE.EOF:
				return new EofRecord(s, t);
			case BIFFRECORDTYPE.INDEX:
				return new IndexRecord(s, t);
			case BIFFRECORDTYPE.SST:
				return new SharedStringTable(s, t);
			case BIFFRECORDTYPE.DEFAULTROWHEIGHT:
				return new DefaultRowHeightRecord(s, t);
			case BIFFRECORDTYPE.DEFCOLWIDTH:
				return new DefColWidthRecord(s, t);
			case BIFFRECORDTYPE.COLINFO:
				return new ColInfoRecord(s, t);
			case BIFFRECORDTYPE.ROW:
				return new RowRecord(s, t);
			case BIFFRECORDTYPE.DBCELL:
				return new DbCellRecord(s, t);
			case BIFFRECORDTYPE.BLANK:
				return new CellRecord(s, t);
			case BIFFRECORDTYPE.MULBLANK:
				return new MulBlankRecord(s, t);
			case BIFFRECORDTYPE.LABEL:
				return new LabelRecord(s, t);
			case BIFFRECORDTYPE.RSTRING:
				return new RichLabelCellRecord(s, t);
			case BIFFRECORDTYPE.LABELSST:
				return new LabelSstRecord(s, t);
			case BIFFRECORDTYPE.BOOLERR:
				return new BoolErrRecord(s, t);
			case BIFFRECORDTYPE.NUMBER:
				return new NumberRecord(s, t);
			case BIFFRECORDTYPE.RK:
				return new RkRecord(s, t);
			case BIFFRECORDTYPE.MULRK:
				return new MulRkRecord(s, t);
			case BIFFRECORDTYPE.FORMULA:
				return new FormulaRecord(s, t);
			case BIFFRECORDTYPE.SHRFMLA:
				return new SharedFormulaRecord(s, t);
			case BIFFRECORDTYPE.TABLEOP:
				return new TableOpRecord(s, t);
			case BIFFRECORDTYPE.ARRAY:
				return new ArrayRecord(s, t);
			case BIFFRECORDTYPE.STRING:
				return new StringValueRecord(s, t);
			case BIFFRECORDTYPE.FORMAT:
				return new FormatEntry(s, t);
			case BIFFRECORDTYPE.SUPBOOK:
				return new SupBook(s, t);
			case BIFFRECORDTYPE.EXTERNNAME:
				return new ExternalName(s, t);
			case BIFFRECORDTYPE.XCT:
				return new CrnRecord(s, t);
			case BIFFRECORDTYPE.CRN:
				return new ValueRangeRecord(s, t);
			case BIFFRECORDTYPE.EXTERNSHEET:
				return new ExternalRefTable(s, t);
			case BIFFRECORDTYPE.NAME:
				return new NameRecord(s, t);
			case BIFFRECORDTYPE.WINDOW1:
				return new WindowRecord(s, t);
			case BIFFRECORDTYPE.BOUNDSHEET:
				return new BoundSheetRecord(s, t);
			case BIFFRECORDTYPE.CONTINUE:
				return new DataBlockRecord(s, t);
			case BIFFRECORDTYPE.WINDOW2:
				return new Window2Record(s, t);
			case BIFFRECORDTYPE.DIMENSIONS:
				return new DimensionsRecord(s, t);
			case BIFFRECORDTYPE.STANDARDWIDTH:
				return new StandardWidthRecord(s, t);
			case BIFFRECORDTYPE.MERGEDCELLS:
				return new MergedCellsRecord(s, t);
			// Types not listed above keep only the generic header and body access.
			default:
				return new BiffRecord(s, t);
			}
		}

		internal byte[] Bytes { get { return buffer; } }

		/// <summary>
		/// Start of the record header, which equals the t passed to the constructor.
		/// </summary>
		internal int Offset {get { return bodyOffset - 4; } }

		/// <summary>
		/// Returns a new array holding the header and body, so changing the result leaves the
		/// buffer untouched.
		/// </summary>
		internal byte[] GetRecordBytes()
		{
			byte[] o = new byte[Size];
			Buffer.BlockCopy(buffer, this.Offset, o, 0, Size);
			return o;
		}

		public BIFFRECORDTYPE ID {
			get
			{
				return (BIFFRECORDTYPE)BitConverter.ToUInt16(buffer, bodyOffset - 4);
			}
		}

		public UInt16 RecordSize 
		{
			get
			{
				return BitConverter.ToUInt16(buffer, bodyOffset - 2);
			}
		}

		public int Size 
		{
			get
			{
				return 4 + RecordSize;
			}
		}

		public byte ReadByte(int s)
		{
			return Buffer.GetByte(buffer, bodyOffset + s);
		}

		public UInt16 ReadUInt16(int s)
		{
			return BitConverter.ToUInt16(buffer, bodyOffset + s);
		}

		public UInt32 ReadUInt32(int s)
		{
			return BitConverter.ToUInt32(buffer, bodyOffset + s);
		}

		public UInt64 ReadUInt64(int s)
		{
			return BitConverter.ToUInt64(buffer, bodyOffset + s);
		}

		public Int16 ReadInt16(int s)
		{
			return BitConverter.ToInt16(buffer, bodyOffset + s);
		}

		public Int32 ReadInt32(int s)
		{
			return BitConverter.ToInt32(buffer, bodyOffset + s);
		}

		public Int64 ReadInt64(int s)
		{
			return BitConverter.ToInt64(buffer, bodyOffset + s);
		}

		public byte[] ReadBytes(int s, int t)
		{
			byte[] u = new byte[(int) (t)];
			Buffer.BlockCopy(buffer, bodyOffset + s, u, 0, t);
			return u;
		}

		public float ReadSingle(int s)
		{
			return BitConverter.ToSingle(buffer, bodyOffset + s);
		}

		public double ReadDouble(int s)
		{
			return BitConverter.ToDouble(buffer, bodyOffset + s);
		}

		/// <summary>
		/// t selects the length prefix: true reads a 16-bit count at s, false reads an 8-bit one.
		/// That many bytes, not characters, follow and are decoded with Encoding.Default. For
		/// example, bytes 03 41 42 43 with t=false give "ABC".
		/// </summary>
		public string ReadString(int s, bool t)
		{
			int u;
			UInt16 v;
			if (t)
			{
				v = ReadUInt16(s);
				u = bodyOffset + s + 2;
			}
			else
			{
				v = ReadByte(s);
				u = bodyOffset + s + 1;
			}
			return Encoding.Default.GetString(buffer, u, v);
		}

		/// <summary>
		/// Here t is the byte count itself, with no prefix to read.
		/// </summary>
		public string ReadString(int s, ushort t)
		{
			int u = bodyOffset + s;
			return Encoding.Default.GetString(buffer, u, (int) (t));

		}

		/// <summary>
		/// Overwrites body bytes in place, so every record built over the same array sees the
		/// change.
		/// </summary>
		public void Write(byte s, int t)
		{
			buffer[bodyOffset + t] = s;
		}

		public void Write(UInt16 s, int t)
		{
			BitConverter.GetBytes(s).CopyTo(buffer, bodyOffset + t);
		}

		public void Write(UInt32 s, int t)
		{
			BitConverter.GetBytes(s).CopyTo(buffer, bodyOffset + t);
		}
	}

	internal class EofRecord : BiffRecord
	{
		internal EofRecord(byte[] s, uint t) : base(s, t)
		{
		}

		internal EofRecord(byte[] s) : this(s, 0)
		{
		}

	}

	internal class FormatEntry : BiffRecord
	{
		internal FormatEntry(byte[] s) : this(s, 0)
		{
		}

		internal FormatEntry(byte[] s, uint t) : base(s, t)
		{
		}

		internal ushort Index
		{
			get {
				return ReadUInt16(0);
			}
		}

		/// <summary>
		/// The format text starts 2 bytes into the body, right after Index, and UnicodeString
		/// parses it.
		/// </summary>
		internal string Format
		{
			get {
				UnicodeString v = new UnicodeString(buffer, (uint)(bodyOffset + 2), true);
				return v.Value;
			}
		}
	}


	/// <summary>
	/// The body holds four 16-bit fields at offsets 0, 2, 4 and 6, read below in that order.
	/// </summary>
	internal class ColInfoRecord : BiffRecord
	{
		internal ColInfoRecord(byte[] s) : this(s, 0)
		{
		}

		internal ColInfoRecord(byte[] s, uint t) : base(s, t)
		{
		}

		public ushort FirstColRange
		{
			get {
				return ReadUInt16(0);
			}
		}

		public ushort LastColRange
		{
			get {
				return ReadUInt16(2);
			}
		}

		public ushort Width
		{
			get {
				return ReadUInt16(4);
			}
		}

		public ushort XF
		{
			get {
				return ReadUInt16(6);
			}
		}
	}

	internal class StandardWidthRecord : BiffRecord
	{
		internal StandardWidthRecord(byte[] s) : this(s, 0)
		{
		}

		internal StandardWidthRecord(byte[] s, uint t) : base(s, t)
		{
		}

		public ushort Width
		{
			get {
				return ReadUInt16(0);
			}
		}
	}

	internal class DefaultRowHeightRecord : BiffRecord
	{
		internal DefaultRowHeightRecord(byte[] s) : this(s, 0)
		{
		}

		internal DefaultRowHeightRecord(byte[] s, uint t) : base(s, t)
		{
		}

		/// <summary>
		/// Height is the second 16-bit field, so the first two body bytes are skipped.
		/// </summary>
		public ushort Height
		{
			get {
				return ReadUInt16(2);
			}
		}
	}
}

namespace Bytescout.XLS.Records2
{
	internal class DefColWidthRecord : BiffRecord
	{
		internal DefColWidthRecord(byte[] s) : this(s, 0)
		{
		}

		internal DefColWidthRecord(byte[] s, uint t) : base(s, t)
		{
		}

		public ushort Width
		{
			get
			{
				return ReadUInt16(0);
			}
		}
	
		
	}
}
