using System;
using System.Collections.Generic;

using Bytescout.XLS.Formula;
using Bytescout.XLS.Constants;
using Bytescout.XLS.Records2;
using FormulaErrors;

namespace FormulaTokens
{
    /// <summary>
    /// One formula token read from a byte buffer at an offset; Length is the number of bytes the
    /// token occupies, and the reader uses it to step to the next token.
    /// </summary>
    class BiffToken {
		protected byte[] Data;

		protected ushort Offset;

		protected TokenTypes TokenKind;

		internal BIFFTOKENCODE Code;

		/// <summary>
		/// One byte covers tokens with no operand data; subclasses set their own fixed or measured
		/// length.
		/// </summary>
		protected ushort Length = 1;

		/// <summary>
		/// Builds a token from its code only, for tokens created in code rather than read from a
		/// buffer.
		/// </summary>
		internal BiffToken(byte y)
        {
			Offset = 0;
			Code = (BIFFTOKENCODE)y;
		}

		protected BiffToken(byte[] y, ushort @as)
        {
			Data = y;
			Offset = @as;
			Code = (BIFFTOKENCODE)y[(int)Offset];
		}

		/// <summary>
		/// Chooses the token class from the byte at the offset. The R, V and A code variants share
		/// one class, and unknown codes fall back to a plain one-byte token.
		/// </summary>
		public static BiffToken Create(byte[] y, ushort @as)
        {
			byte by = y[(int)@as];
			switch ((BIFFTOKENCODE)by)
			{
				case BIFFTOKENCODE.tExp:
					return new ExpToken(y, @as);
				case BIFFTOKENCODE.tTbl:
					return new TableToken(y, @as);
				case BIFFTOKENCODE.tAdd:
					return new AddToken(y, @as);
				case BIFFTOKENCODE.tSub:
					return new SubtractToken(y, @as);
				case BIFFTOKENCODE.tMul:
					return new MultiplyOperator(y, @as);
				case BIFFTOKENCODE.tDiv:
					return new DivideOperator(y, @as);
				case BIFFTOKENCODE.tPower:
					return new PowerOperator(y, @as);
				case BIFFTOKENCODE.tConcat:
					return new ConcatOperator(y, @as);
				case BIFFTOKENCODE.tLT:
					return new LessThanOperator(y, @as);
				case BIFFTOKENCODE.tLE:
					return new LessOrEqualOperator(y, @as);
				case BIFFTOKENCODE.tEQ:
					return new EqualOperator(y, @as);
				case BIFFTOKENCODE.tGE:
					return new GreaterOrEqualOperator(y, @as);
				case BIFFTOKENCODE.tGT:
					return new GreaterThanOperator(y, @as);
				case BIFFTOKENCODE.tNE:
					return new NotEqualOperator(y, @as);
				case BIFFTOKENCODE.tIsect:
					return new IntersectOperator(y, @as);
				case BIFFTOKENCODE.tList:
					return new UnionOperator(y, @as);
				case BIFFTOKENCODE.tRange:
					return new RangeOperator(y, @as);
				case BIFFTOKENCODE.tUplus:
					return new UnaryPlusOperator(y, @as);
				case BIFFTOKENCODE.tUminus:
					return new NegateOperator(y, @as);
				case BIFFTOKENCODE.tPercent:
					return new PercentOperator(y, @as);
				case BIFFTOKENCODE.tParen:
					return new ParenthesisToken(y, @as);
				case BIFFTOKENCODE.tMissArg:
					return new MissingArgToken(y, @as);
				case BIFFTOKENCODE.tStr:
					return new StringToken(y, @as);
				case BIFFTOKENCODE.tErr:
					return new ErrorToken(y, @as);
				case BIFFTOKENCODE.tAttr:
					return new AttributeToken(y, @as);
				case BIFFTOKENCODE.tBool:
					return new BoolToken(y, @as);
				case BIFFTOKENCODE.tInt:
					return new IntToken(y, @as);
				case BIFFTOKENCODE.tNum:
					return new NumberToken(y, @as);
				case BIFFTOKENCODE.tArrayR:
				case BIFFTOKENCODE.tArrayV:
				case BIFFTOKENCODE.tArrayA:
					return new ArrayToken(y, @as);
				case BIFFTOKENCODE.tFuncR:
				case BIFFTOKENCODE.tFuncV:
				case BIFFTOKENCODE.tFuncA:
					return new FixedFunctionToken(y, @as);
				case BIFFTOKENCODE.tFuncVarR:
				case BIFFTOKENCODE.tFuncVarV:
				case BIFFTOKENCODE.tFuncVarA:
					return new VariableFunctionToken(y, @as);
				case BIFFTOKENCODE.tNameR:
				case BIFFTOKENCODE.tNameV:
				case BIFFTOKENCODE.tNameA:
					return new DefinedNameToken(y, @as);
				case BIFFTOKENCODE.tRefR:
				case BIFFTOKENCODE.tRefV:
				case BIFFTOKENCODE.tRefA:
					return new CellReference(y, @as);
				case BIFFTOKENCODE.tAreaR:
				case BIFFTOKENCODE.tAreaV:
				case BIFFTOKENCODE.tAreaA:
					return new AreaReference(y, @as);
				case BIFFTOKENCODE.tMemAreaR:
				case BIFFTOKENCODE.tMemAreaV:
				case BIFFTOKENCODE.tMemAreaA:
					return new ExtraDataToken(y, @as);
				case BIFFTOKENCODE.tRefErrR:
				case BIFFTOKENCODE.tRefErrV:
				case BIFFTOKENCODE.tRefErrA:
					return new RefErrorToken(y, @as);
				case BIFFTOKENCODE.tAreaErrR:
				case BIFFTOKENCODE.tAreaErrV:
				case BIFFTOKENCODE.tAreaErrA:
					return new AreaErrorToken(y, @as);
				case BIFFTOKENCODE.tRefNR:
				case BIFFTOKENCODE.tRefNV:
				case BIFFTOKENCODE.tRefNA:
					return new SharedCellReference(y, @as);
				case BIFFTOKENCODE.tAreaNR:
				case BIFFTOKENCODE.tAreaNV:
				case BIFFTOKENCODE.tAreaNA:
					return new SharedAreaReference(y, @as);
				case BIFFTOKENCODE.tNameXR:
				case BIFFTOKENCODE.tNameXV:
				case BIFFTOKENCODE.tNameXA:
					return new ExternalNameToken(y, @as);
				case BIFFTOKENCODE.tRef3dR:
				case BIFFTOKENCODE.tRef3dV:
				case BIFFTOKENCODE.tRef3dA:
					return new Cell3DReference(y, @as);
				case BIFFTOKENCODE.tArea3dR:
				case BIFFTOKENCODE.tArea3dV:
				case BIFFTOKENCODE.tArea3dA:
					return new Area3DReference(y, @as);
				case BIFFTOKENCODE.tRefErr3dR:
				case BIFFTOKENCODE.tRefErr3dV:
				case BIFFTOKENCODE.tRefErr3dA:
					return new Ref3DErrorToken(y, @as);
				case BIFFTOKENCODE.tAreaErr3dR:
				case BIFFTOKENCODE.tAreaErr3dV:
				case BIFFTOKENCODE.tAreaErr3dA:
					return new Area3DErrorToken(y, @as);
				default:
					return new BiffToken(y, @as);
			}
		}
		public ushort Size
        {
			get
			{
				return this.Length;
			}
		}
		public TokenTypes TokenType
        {
			get
			{
				return this.TokenKind;
			}
		}
		/// <summary>
		/// Positions are relative to the token start, so position 0 is the token code itself.
		/// </summary>
		public byte ReadByte(int y)
        {
			return System.Buffer.GetByte(this.Data, (int)this.Offset + y);
		}
		public uint ReadUInt16(ushort y)
        {
			return (uint)System.BitConverter.ToUInt16(this.Data, (int)(this.Offset + y));
		}
		public double ReadDouble(ushort y)
        {
			return System.BitConverter.ToDouble(this.Data, (int)(this.Offset + y));
		}
		/// <summary>
		/// Copies exactly Length bytes; for an array token this excludes the trailing value data
		/// counted in AddDataSize.
		/// </summary>
		public byte[] CopyBytes()
        {
			byte[] array = new byte[(int)this.Length];
			System.Buffer.BlockCopy(this.Data, (int)this.Offset, array, 0, (int)this.Length);
			return array;
		}
		public List<byte> ToByteList()
        {
			List<byte> list = new List<byte>();
			for (int i = (int)this.Offset; i < (int)(this.Offset + this.Length); i++)
			{
				list.Add(this.Data[i]);
			}
			return list;
		}
	}
	/// <summary>
	/// Row and column as 16-bit values right after the code, giving 5 bytes in all.
	/// </summary>
	class ExpToken : BiffToken
    {
		internal ExpToken(byte[] y, ushort @as) : base(y, @as)
        {
			this.TokenKind = TokenTypes.Special;
			this.Length = 5;
		}
		public uint Row
		{
			get
			{
				return base.ReadUInt16(1);
			}
		}
		public uint Col
        {
			get
            {
				return base.ReadUInt16(3);
			}
		}
    }
	class TableToken : ExpToken
    {
		internal TableToken(byte[] y, ushort @as) : base(y, @as)
		{
		}
	}
	abstract class OperandToken : BiffToken {
		internal abstract object GetValue();
		internal OperandToken(byte[] y, ushort @as) : base(y, @as)
        {
			this.TokenKind = TokenTypes.Operand;
		}
		internal OperandToken(byte y) : base(y)
        {
			this.TokenKind = TokenTypes.Operand;
		}
	}
	abstract class ConstantToken : OperandToken
    {
		internal ConstantToken(byte[] y, ushort @as) : base(y, @as)
        {
			this.TokenKind = TokenTypes.ConstantOperand;
		}
		internal ConstantToken(byte y) : base(y)
        {
			this.TokenKind = TokenTypes.ConstantOperand;
		}
	}
	class MissingArgToken : ConstantToken {
		internal MissingArgToken(byte[] y, ushort @as) : base(y, @as)
        {
		}
		internal override object GetValue()
        {
			return null;
		}
		public override string ToString()
		{
			return "";
		}
	}
	class StringToken : ConstantToken {
		private UnicodeString stringValue;
		internal StringToken(byte[] y, ushort @as) : base(y, @as)
		{
			// The string starts after the code byte; the token length is the encoded string size
			// plus that byte.
			this.stringValue = new UnicodeString(y, @as + 1u, false);
			this.Length = (ushort)(this.stringValue.Size + 1u);
		}
		/// <summary>
		/// Built tokens store encoded bytes but leave stringValue unset, so GetValue and ToString
		/// need a token read from a buffer.
		/// </summary>
		internal StringToken(string y) : base(23)
        {
			List<byte> list = new List<byte>();
			list.Add(23);
			list.AddRange(CellValueEncoder.EncodeShortUnicode(y));
			this.Length = (ushort)list.Count;
			this.Data = list.ToArray();
		}
		internal override object GetValue()
        {
			return this.stringValue.Value;
		}
		public override string ToString()
		{
			return "\"" + this.stringValue.Value + "\"";
		}
	}
	class ErrorToken : ConstantToken {
		internal ErrorToken(byte[] y, ushort @as) : base(y, @as)
        {
			this.Length = 2;
		}
		internal ErrorToken(byte y) : base(28)
        {
			this.Length = 2;
			this.Data = new byte[(int)this.Length];
			this.Data[0] = 28;
			this.Data[1] = y;
		}
		internal override object GetValue()
        {
			// The error code is the byte after the token code; ToString maps the known codes and
			// shows any other as "Unknown Error".
			return (FORMULAERROR)this.Data[(int)this.Offset + 1];
		}
		public override string ToString()
        {
			switch (this.Data[(int)this.Offset + 1])
			{
				case 0:
					return "#NULL!";
				case 7:
					return "#DIV/0!";
				case 15:
					return "#VALUE!";
				case 23:
					return "#REF!";
				case 29:
					return "#NAME?";
				case 36:
					return "#NUM!";
				case 42:
					return "#N/A";
				default:
					return "Unknown Error";
			}
		}
    }
	class BoolToken : ConstantToken {
		internal BoolToken(byte[] y, ushort @as) : base(y, @as)
        {
			this.Length = 2;
		}
		internal BoolToken(bool y) : base(29) {
			this.Length = 2;
			this.Data = new byte[(int)this.Length];
			this.Data[0] = 29;
			this.Data[1] = (byte)(y ? 1 : 0);
		}
		internal override object GetValue()
        {
			// Any nonzero byte counts as TRUE.
			return this.Data[(int)this.Offset + 1] > 0;
		}
		public override string ToString()
		{
			if (this.Data[(int)this.Offset + 1] > 0)
			{
				return "TRUE";
			}
			return "FALSE";
		}
	}
	class IntToken : ConstantToken {
		internal IntToken(byte[] y, ushort @as) : base(y, @as)
		{
			this.Length = 3;
		}
		internal IntToken(short y) : base(30) {
			this.Length = 3;
			this.Data = new byte[(int)this.Length];
			this.Data[0] = 30;
			System.BitConverter.GetBytes(y).CopyTo(this.Data, 1);
		}
		internal IntToken(string y) : base(30)
        {
			this.Length = 3;
			this.Data = new byte[(int)this.Length];
			this.Data[0] = 30;
			short value = short.Parse(y);
			System.BitConverter.GetBytes(value).CopyTo(this.Data, 1);
		}
		internal override object GetValue()
        {
			// The 16-bit value is read unsigned, so a short built from a negative number reads
			// back as a large positive one, e.g. -1 becomes 65535.
			return (int)base.ReadUInt16(1);
		}
		public override string ToString()
        {
			return base.ReadUInt16(1).ToString();
		}
    }
	/// <summary>
	/// Eight-byte double after the code byte, 9 bytes in all.
	/// </summary>
	class NumberToken : ConstantToken {
		internal NumberToken(byte[] y, ushort @as) : base(y, @as)
        {
			this.Length = 9;
		}
		internal NumberToken(double y) : base(31) {
			this.Length = 9;
			this.Data = new byte[(int)this.Length];
			this.Data[0] = 31;
			System.BitConverter.GetBytes(y).CopyTo(this.Data, 1);
		}
		internal NumberToken(string y) : base(31) {
			this.Length = 9;
			this.Data = new byte[(int)this.Length];
			this.Data[0] = 31;
			double value = double.Parse(y, System.Globalization.CultureInfo.InvariantCulture);
			System.BitConverter.GetBytes(value).CopyTo(this.Data, 1);
		}
		internal override object GetValue()
        {
			return base.ReadDouble(1);
		}
		public override string ToString()
        {
			return base.ReadDouble(1).ToString(System.Globalization.CultureInfo.InvariantCulture);
		}
	}
	class ArrayToken : ConstantToken {
		private ushort dataPosition;
		private ushort dataSize;
		private string displayText;
		private object[,] values;
		/// <summary>
		/// Only the 8-byte token is counted here; its values sit elsewhere in the buffer and are
		/// read when AddDataPos is set.
		/// </summary>
		internal ArrayToken(byte[] y, ushort @as) : base(y, @as)
		{
			this.Length = 8;
		}
		internal ArrayToken() : base(64)
        {
			List<byte> list = new List<byte>();
			list.Add(64);
			list.AddRange(new byte[7]);
			this.Length = (ushort)list.Count;
			this.Data = list.ToArray();
		}
		/// <summary>
		/// Reads the array's values at the given position. The stored column and row counts are one
		/// less than the real counts; each entry starts with a type byte and most types take 9
		/// bytes.
		/// </summary>
		public ushort AddDataPos
        {
			set
            {
				this.dataPosition = value;
				ushort num = (ushort)((ulong)this.Data[(int)this.dataPosition] + 1uL);
				ushort num2 = (ushort)((ulong)BitConverter.ToUInt16(this.Data, (int)(this.dataPosition + 1)) + 1uL);
				ushort num3 = (ushort)(this.dataPosition + 3);
				// Early check that the buffer is long enough for at least one byte per entry, e.g.
				// a 3x2 array needs 6 bytes after its 3-byte header.
				if ((long)num * (long)num2 > (long)this.Data.Length - (long)num3)
				{
					throw new Bytescout.XLS.XLSException("Invalid array constant");
				}
				this.values = new object[(int)num2, (int)num];
				System.Text.StringBuilder stringBuilder = new System.Text.StringBuilder();
				for (int i = 0; i < (int)num2; i++)
				{
					for (int j = 0; j < (int)num; j++)
					{
						ushort entryStart = num3;
						switch (this.Data[(int)num3])
						{
							case 0:
								num3 = (ushort)(num3 + 9);
								break;
							case 1:
								stringBuilder.Append(BitConverter.ToDouble(this.Data, (int)(num3 + 1)).ToString(System.Globalization.CultureInfo.InvariantCulture));
								this.values[i, j] = BitConverter.ToDouble(this.Data, (int)(num3 + 1));
								num3 = (ushort)(num3 + 9);
								break;
							case 2:
								ushort num4;
								UnicodeString str = new UnicodeString(this.Data, num3 + 1u);
								num4 = (ushort)str.Size;
								stringBuilder.Append("\"" + str.Value + "\"");
								this.values[i, j] = str.Value;
								// Strings are variable-length: the type byte plus the encoded
								// string size.
								num3 = (ushort)((ulong)num3 + (ulong)(ulong)num4 + 1uL);
								break;
							case 4:
								if (this.Data[(int)num3 + 1] == 0)
								{
									stringBuilder.Append("FALSE");
									this.values[i, j] = false;
								}
								else
								{
									stringBuilder.Append("TRUE");
									this.values[i, j] = true;
								}
								num3 = (ushort)(num3 + 9);
								break;
							case 16:
								stringBuilder.Append(ErrorCodes.ErrorCodeToText(this.Data[(int)num3 + 1]));
								this.values[i, j] = (FORMULAERROR)this.Data[(int)num3 + 1];
								num3 = (ushort)(num3 + 9);
								break;
							default:
								stringBuilder.Append("Unknown Value");
								this.values[i, j] = "Unknown Value";
								num3 = (ushort)(num3 + 9);
								break;
						}
						// The position is a 16-bit value; if it does not move forward it has
						// wrapped, and reading further would go over earlier data, so the array is
						// rejected.
						if (num3 <= entryStart)
						{
							throw new Bytescout.XLS.XLSException("Invalid array constant");
						}
						// Items are shown comma-separated within a row and rows separated by
						// semicolons, e.g. {1,2;3,4}.
						if (j < (int)(num - 1))
						{
							stringBuilder.Append(",");
						}
					}
					if (i < (int)(num2 - 1))
					{
						stringBuilder.Append(";");
					}
				}
				this.displayText = stringBuilder.ToString();
				// Bytes used by the value data, so the reader can skip past it.
				this.dataSize = (ushort)(num3 - this.dataPosition);
			}
		}
		public ushort AddDataSize
        {
			get
            {
				return this.dataSize;
			}
		}
		internal override object GetValue()
        {
			return this.values;
		}
		public override string ToString()
		{
			return "{" + this.displayText + "}";
		}
	}
	abstract class PrecedenceToken : BiffToken {
		internal int Precedence;
		internal PrecedenceToken(byte[] y, ushort @as) : base(y, @as)
        {
		}
		internal PrecedenceToken(byte y) : base(y)
        {
		}
	}
	/// <summary>
	/// The start and end markers use codes outside the token table and carry precedence 0 and 1,
	/// below every operator, so they bound the operator stack.
	/// </summary>
	class StartMarkerToken : PrecedenceToken {
		internal StartMarkerToken() : base(240) {
			this.Precedence = 0;
		}
		internal StartMarkerToken(byte y) : base(y)
        {
			this.Data = new byte[]{ y };
		}
	}
	class EndMarkerToken : PrecedenceToken {
		internal EndMarkerToken() : base(241) {
			this.Precedence = 1;
		}
		internal EndMarkerToken(byte y) : base(y)
        {
			this.Data = new byte[]
			{
				y
			};
		}
	}
	abstract class BinaryOperatorToken : PrecedenceToken {
		internal abstract object Evaluate(object p0, object p1);
		internal BinaryOperatorToken(byte[] y, ushort @as) : base(y, @as)
        {
			this.TokenKind = TokenTypes.BinaryOperator;
		}
		internal BinaryOperatorToken(byte y) : base(y) {
			this.Data = new byte[]
			{
				y
			};
			this.TokenKind = TokenTypes.BinaryOperator;
		}
	}
	class AddToken : BinaryOperatorToken {
		internal AddToken(byte[] y, ushort @as) : base(y, @as)
        {
		}
		internal AddToken() : base(3)
        {
			this.Precedence = 4;
		}
		/// <summary>
		/// Arguments arrive as the right operand first: operands are unwrapped to values and added
		/// as doubles; a value that cannot convert throws.
		/// </summary>
		internal override object Evaluate(object y, object @as)
        {
			object obj = (!(y is OperandToken)) ? y : ((OperandToken)y).GetValue();
			object value = (!(@as is OperandToken)) ? @as : ((OperandToken)@as).GetValue();
			return System.Convert.ToDouble(value) + System.Convert.ToDouble(obj);
		}
		public override string ToString()
		{
			return "+";
		}
	}
	class SubtractToken : BinaryOperatorToken {
		internal SubtractToken(byte[] y, ushort @as) : base(y, @as)
		{
		}
		internal SubtractToken() : base(4)
		{
			this.Precedence = 4;
		}
		internal override object Evaluate(object y, object @as)
        {
			object obj = (!(y is OperandToken)) ? y : ((OperandToken)y).GetValue();
			object value = (!(@as is OperandToken)) ? @as : ((OperandToken)@as).GetValue();
			return System.Convert.ToDouble(value) - System.Convert.ToDouble(obj);
		}
		public override string ToString()
		{
			return "-";
		}
	}
}
