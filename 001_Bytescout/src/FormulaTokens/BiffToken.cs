/*
 * Turns the bytes of a stored formula into token objects, and builds new tokens from values.
 * Create reads the code byte at an offset and returns the matching subclass, which records its
 * Length so a caller can step to the next token by Size. Tokens read this way view the caller's
 * array at their offset, while value constructors give each token its own array starting at offset
 * 0. CopyBytes or ToByteList return the token's bytes either way. Operand tokens give their value
 * through GetValue, and binary operators combine two such values in Evaluate.
 */
using System;
using System.Collections.Generic;

using Bytescout.XLS.Formula;
using Bytescout.XLS.Constants;
using Bytescout.XLS.Records2;
using FormulaErrors;

namespace FormulaTokens
{
    /// <summary>
    /// Base of all tokens: a code byte at Offset in Data, followed by Length - 1 bytes of payload.
    /// Subclasses read that payload through the Read methods, with positions counted from the code
    /// byte.
    /// </summary>
    class BiffToken {
		/// <summary>
		/// For tokens made by Create this is the array passed in, held by reference, so all tokens
		/// read from one formula share it.
		/// </summary>
		protected byte[] Data;

		protected ushort Offset;

		protected TokenTypes TokenKind;

		internal BIFFTOKENCODE Code;

		/// <summary>
		/// Defaults to 1, the size of a token that is only its code byte; subclasses with a payload
		/// overwrite it in their constructors.
		/// </summary>
		protected ushort Length = 1;

		/// <summary>
		/// Used by tokens built from values; Data is left for the subclass to fill, with the code
		/// byte at index 0.
		/// </summary>
		internal BiffToken(byte code)
        {
			Offset = 0;
			Code = (BIFFTOKENCODE)code;
		}

		protected BiffToken(byte[] data, ushort offset)
        {
			Data = data;
			Offset = offset;
			Code = (BIFFTOKENCODE)data[(int)Offset];
		}

		/// <summary>
		/// The R, V and A codes of one kind share a single class; tRefR, tRefV and tRefA, for
		/// example, all give a CellReference. A caller that needs to tell them apart uses Code.
		/// </summary>
		public static BiffToken Create(byte[] data, ushort offset)
        {
			byte by = data[(int)offset];
			switch ((BIFFTOKENCODE)by)
			{
				case BIFFTOKENCODE.tExp:
					return new ExpToken(data, offset);
				case BIFFTOKENCODE.tTbl:
					return new TableToken(data, offset);
				case BIFFTOKENCODE.tAdd:
					return new AddToken(data, offset);
				case BIFFTOKENCODE.tSub:
					return new SubtractToken(data, offset);
				case BIFFTOKENCODE.tMul:
					return new MultiplyOperator(data, offset);
				case BIFFTOKENCODE.tDiv:
					return new DivideOperator(data, offset);
				case BIFFTOKENCODE.tPower:
					return new PowerOperator(data, offset);
				case BIFFTOKENCODE.tConcat:
					return new ConcatOperator(data, offset);
				case BIFFTOKENCODE.tLT:
					return new LessThanOperator(data, offset);
				case BIFFTOKENCODE.tLE:
					return new LessOrEqualOperator(data, offset);
				case BIFFTOKENCODE.tEQ:
					return new EqualOperator(data, offset);
				case BIFFTOKENCODE.tGE:
					return new GreaterOrEqualOperator(data, offset);
				case BIFFTOKENCODE.tGT:
					return new GreaterThanOperator(data, offset);
				case BIFFTOKENCODE.tNE:
					return new NotEqualOperator(data, offset);
				case BIFFTOKENCODE.tIsect:
					return new IntersectOperator(data, offset);
				case BIFFTOKENCODE.tList:
					return new UnionOperator(data, offset);
				case BIFFTOKENCODE.tRange:
					return new RangeOperator(data, offset);
				case BIFFTOKENCODE.tUplus:
					return new UnaryPlusOperator(data, offset);
				case BIFFTOKENCODE.tUminus:
					return new NegateOperator(data, offset);
				case BIFFTOKENCODE.tPercent:
					return new PercentOperator(data, offset);
				case BIFFTOKENCODE.tParen:
					return new ParenthesisToken(data, offset);
				case BIFFTOKENCODE.tMissArg:
					return new MissingArgToken(data, offset);
				case BIFFTOKENCODE.tStr:
					return new StringToken(data, offset);
				case BIFFTOKENCODE.tErr:
					return new ErrorToken(data, offset);
				case BIFFTOKENCODE.tAttr:
					return new AttributeToken(data, offset);
				case BIFFTOKENCODE.tBool:
					return new BoolToken(data, offset);
				case BIFFTOKENCODE.tInt:
					return new IntToken(data, offset);
				case BIFFTOKENCODE.tNum:
					return new NumberToken(data, offset);
				case BIFFTOKENCODE.tArrayR:
				case BIFFTOKENCODE.tArrayV:
				case BIFFTOKENCODE.tArrayA:
					return new ArrayToken(data, offset);
				case BIFFTOKENCODE.tFuncR:
				case BIFFTOKENCODE.tFuncV:
				case BIFFTOKENCODE.tFuncA:
					return new FixedFunctionToken(data, offset);
				case BIFFTOKENCODE.tFuncVarR:
				case BIFFTOKENCODE.tFuncVarV:
				case BIFFTOKENCODE.tFuncVarA:
					return new VariableFunctionToken(data, offset);
				case BIFFTOKENCODE.tNameR:
				case BIFFTOKENCODE.tNameV:
				case BIFFTOKENCODE.tNameA:
					return new DefinedNameToken(data, offset);
				case BIFFTOKENCODE.tRefR:
				case BIFFTOKENCODE.tRefV:
				case BIFFTOKENCODE.tRefA:
					return new CellReference(data, offset);
				case BIFFTOKENCODE.tAreaR:
				case BIFFTOKENCODE.tAreaV:
				case BIFFTOKENCODE.tAreaA:
					return new AreaReference(data, offset);
				case BIFFTOKENCODE.tMemAreaR:
				case BIFFTOKENCODE.tMemAreaV:
				case BIFFTOKENCODE.tMemAreaA:
					return new ExtraDataToken(data, offset);
				case BIFFTOKENCODE.tRefErrR:
				case BIFFTOKENCODE.tRefErrV:
				case BIFFTOKENCODE.tRefErrA:
					return new RefErrorToken(data, offset);
				case BIFFTOKENCODE.tAreaErrR:
				case BIFFTOKENCODE.tAreaErrV:
				case BIFFTOKENCODE.tAreaErrA:
					return new AreaErrorToken(data, offset);
				case BIFFTOKENCODE.tRefNR:
				case BIFFTOKENCODE.tRefNV:
				case BIFFTOKENCODE.tRefNA:
					return new SharedCellReference(data, offset);
				case BIFFTOKENCODE.tAreaNR:
				case BIFFTOKENCODE.tAreaNV:
				case BIFFTOKENCODE.tAreaNA:
					return new SharedAreaReference(data, offset);
				case BIFFTOKENCODE.tNameXR:
				case BIFFTOKENCODE.tNameXV:
				case BIFFTOKENCODE.tNameXA:
					return new ExternalNameToken(data, offset);
				case BIFFTOKENCODE.tRef3dR:
				case BIFFTOKENCODE.tRef3dV:
				case BIFFTOKENCODE.tRef3dA:
					return new Cell3DReference(data, offset);
				case BIFFTOKENCODE.tArea3dR:
				case BIFFTOKENCODE.tArea3dV:
				case BIFFTOKENCODE.tArea3dA:
					return new Area3DReference(data, offset);
				case BIFFTOKENCODE.tRefErr3dR:
				case BIFFTOKENCODE.tRefErr3dV:
				case BIFFTOKENCODE.tRefErr3dA:
					return new Ref3DErrorToken(data, offset);
				case BIFFTOKENCODE.tAreaErr3dR:
				case BIFFTOKENCODE.tAreaErr3dV:
				case BIFFTOKENCODE.tAreaErr3dA:
					return new Area3DErrorToken(data, offset);
				// An unrecognised code still yields a token of Length 1, so a caller stepping by
				// Size moves one byte on.
				default:
					return new BiffToken(data, offset);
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
		/// Positions in these readers are relative to the code byte, so position 1 is the first
		/// payload byte; BitConverter reads in the machine's byte order.
		/// </summary>
		public byte ReadByte(int position)
        {
			return System.Buffer.GetByte(this.Data, (int)this.Offset + position);
		}
		public uint ReadUInt16(ushort position)
        {
			return (uint)System.BitConverter.ToUInt16(this.Data, (int)(this.Offset + position));
		}
		public double ReadDouble(ushort position)
        {
			return System.BitConverter.ToDouble(this.Data, (int)(this.Offset + position));
		}
		/// <summary>
		/// Copies exactly Size bytes from the token's own start, so the result holds this token
		/// without its neighbours in a shared buffer.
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
	/// Five bytes: the code, then a 16-bit row at position 1 and a 16-bit column at position 3.
	/// </summary>
	class ExpToken : BiffToken
    {
		internal ExpToken(byte[] data, ushort offset) : base(data, offset)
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
	/// <summary>
	/// Uses the same five-byte layout as ExpToken under its own class.
	/// </summary>
	class TableToken : ExpToken
    {
		internal TableToken(byte[] data, ushort offset) : base(data, offset)
		{
		}
	}
	/// <summary>
	/// Operand tokens report their value through GetValue, which Add and Subtract call when given a
	/// token instead of a plain value.
	/// </summary>
	abstract class OperandToken : BiffToken {
		internal abstract object GetValue();
		internal OperandToken(byte[] data, ushort offset) : base(data, offset)
        {
			this.TokenKind = TokenTypes.Operand;
		}
		internal OperandToken(byte code) : base(code)
        {
			this.TokenKind = TokenTypes.Operand;
		}
	}
	abstract class ConstantToken : OperandToken
    {
		internal ConstantToken(byte[] data, ushort offset) : base(data, offset)
        {
			this.TokenKind = TokenTypes.ConstantOperand;
		}
		internal ConstantToken(byte code) : base(code)
        {
			this.TokenKind = TokenTypes.ConstantOperand;
		}
	}
	class MissingArgToken : ConstantToken {
		internal MissingArgToken(byte[] data, ushort offset) : base(data, offset)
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
		/// <summary>
		/// The string starts right after the code byte, and Length is its encoded size plus that
		/// code byte.
		/// </summary>
		internal StringToken(byte[] data, ushort offset) : base(data, offset)
		{
			this.stringValue = new UnicodeString(data, offset + 1u, false);
			this.Length = (ushort)(this.stringValue.Size + 1u);
		}
		/// <summary>
		/// Builds the code byte followed by the bytes from CellValueEncoder.EncodeShortUnicode,
		/// with Length covering both.
		/// </summary>
		internal StringToken(string text) : base((byte)BIFFTOKENCODE.tStr)
        {
			List<byte> list = new List<byte>();
			list.Add((byte)BIFFTOKENCODE.tStr);
			list.AddRange(CellValueEncoder.EncodeShortUnicode(text));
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
	/// <summary>
	/// Two bytes: the code, then the error code that GetValue and ToString read. ToString names
	/// seven codes and gives "Unknown Error" for any other.
	/// </summary>
	class ErrorToken : ConstantToken {
		internal ErrorToken(byte[] data, ushort offset) : base(data, offset)
        {
			this.Length = 2;
		}
		internal ErrorToken(byte errorCode) : base((byte)BIFFTOKENCODE.tErr)
        {
			this.Length = 2;
			this.Data = new byte[(int)this.Length];
			this.Data[0] = (byte)BIFFTOKENCODE.tErr;
			this.Data[1] = errorCode;
		}
		internal override object GetValue()
        {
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
	/// <summary>
	/// Two bytes, the code and a flag. Reading treats any nonzero flag as TRUE, and the value
	/// constructor writes 1 or 0.
	/// </summary>
	class BoolToken : ConstantToken {
		internal BoolToken(byte[] data, ushort offset) : base(data, offset)
        {
			this.Length = 2;
		}
		internal BoolToken(bool value) : base((byte)BIFFTOKENCODE.tBool) {
			this.Length = 2;
			this.Data = new byte[(int)this.Length];
			this.Data[0] = (byte)BIFFTOKENCODE.tBool;
			this.Data[1] = (byte)(value ? 1 : 0);
		}
		internal override object GetValue()
        {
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
	/// <summary>
	/// Three bytes: the code, then a 16-bit integer at position 1 that is read unsigned.
	/// </summary>
	class IntToken : ConstantToken {
		internal IntToken(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 3;
		}
		internal IntToken(short value) : base((byte)BIFFTOKENCODE.tInt) {
			this.Length = 3;
			this.Data = new byte[(int)this.Length];
			this.Data[0] = (byte)BIFFTOKENCODE.tInt;
			System.BitConverter.GetBytes(value).CopyTo(this.Data, 1);
		}
		/// <summary>
		/// short.Parse throws OverflowException for text outside -32768 to 32767, such as "40000",
		/// and FormatException for text that is not an integer.
		/// </summary>
		internal IntToken(string text) : base((byte)BIFFTOKENCODE.tInt)
        {
			this.Length = 3;
			this.Data = new byte[(int)this.Length];
			this.Data[0] = (byte)BIFFTOKENCODE.tInt;
			short value = short.Parse(text);
			System.BitConverter.GetBytes(value).CopyTo(this.Data, 1);
		}
		internal override object GetValue()
        {
			return (int)base.ReadUInt16(1);
		}
		public override string ToString()
        {
			return base.ReadUInt16(1).ToString();
		}
    }
	/// <summary>
	/// Nine bytes: the code, then an 8-byte double at position 1. The text constructor and ToString
	/// both use InvariantCulture, so "1.5" reads and prints with a '.'.
	/// </summary>
	class NumberToken : ConstantToken {
		internal NumberToken(byte[] data, ushort offset) : base(data, offset)
        {
			this.Length = 9;
		}
		internal NumberToken(double value) : base((byte)BIFFTOKENCODE.tNum) {
			this.Length = 9;
			this.Data = new byte[(int)this.Length];
			this.Data[0] = (byte)BIFFTOKENCODE.tNum;
			System.BitConverter.GetBytes(value).CopyTo(this.Data, 1);
		}
		internal NumberToken(string text) : base((byte)BIFFTOKENCODE.tNum) {
			this.Length = 9;
			this.Data = new byte[(int)this.Length];
			this.Data[0] = (byte)BIFFTOKENCODE.tNum;
			double value = double.Parse(text, System.Globalization.CultureInfo.InvariantCulture);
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
	/// <summary>
	/// The token itself is eight bytes, the code followed by seven bytes that are left zero when
	/// built. The array's values sit elsewhere in Data and are read when AddDataPos is set.
	/// </summary>
	class ArrayToken : ConstantToken {
		private ushort dataPosition;
		private ushort dataSize;
		private string displayText;
		private object[,] values;
		internal ArrayToken(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 8;
		}
		internal ArrayToken() : base((byte)BIFFTOKENCODE.tArrayV)
        {
			List<byte> list = new List<byte>();
			list.Add((byte)BIFFTOKENCODE.tArrayV);
			list.AddRange(new byte[7]);
			this.Length = (ushort)list.Count;
			this.Data = list.ToArray();
		}
		/// <summary>
		/// Setting the position parses the array there: one byte of columns minus 1, a 16-bit count
		/// of rows minus 1, then the entries row by row. Each entry starts with a type byte: 1 for
		/// a number, 2 for a string, 4 for a boolean, 16 for an error, and 0 for empty, which stays
		/// null in values. Every type except string takes nine bytes. A 1 by 2 array holding 1 and
		/// "a" displays as {1,"a"}, and rows are separated by ';'.
		/// </summary>
		public ushort AddDataPos
        {
			set
            {
				this.dataPosition = value;
				ushort num = (ushort)((ulong)this.Data[(int)this.dataPosition] + 1uL);
				ushort num2 = (ushort)((ulong)BitConverter.ToUInt16(this.Data, (int)(this.dataPosition + 1)) + 1uL);
				ushort num3 = (ushort)(this.dataPosition + 3);
				// Every entry takes at least one byte, so more entries than bytes left after the
				// 3-byte header cannot fit and are rejected before the array is allocated.
				if ((long)num * (long)num2 > (long)this.Data.Length - (long)num3)
				{
					throw new Bytescout.XLS.XLSException("Invalid array constant");
				}
				// values is indexed as [row, column].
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
						// num3 is a ushort, so an offset that passes 65535 wraps to a smaller
						// number; this check catches that, as well as any entry that did not move
						// forward.
						if (num3 <= entryStart)
						{
							throw new Bytescout.XLS.XLSException("Invalid array constant");
						}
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
				// dataSize counts the 3-byte header as well as the entries, so a 1 by 1 number
				// array takes 3 + 9 = 12 bytes.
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
	/// <summary>
	/// Precedence stays 0 unless a constructor sets it. The start marker uses 0 and the end marker
	/// 1, while Add and Subtract built without data use 4.
	/// </summary>
	abstract class PrecedenceToken : BiffToken {
		internal int Precedence;
		internal PrecedenceToken(byte[] data, ushort offset) : base(data, offset)
        {
		}
		internal PrecedenceToken(byte code) : base(code)
        {
		}
	}
	class StartMarkerToken : PrecedenceToken {
		internal StartMarkerToken() : base((byte)BIFFTOKENCODE.tOpenParen) {
			this.Precedence = 0;
		}
		internal StartMarkerToken(byte code) : base(code)
        {
			this.Data = new byte[]{ code };
		}
	}
	class EndMarkerToken : PrecedenceToken {
		internal EndMarkerToken() : base((byte)BIFFTOKENCODE.tCloseParen) {
			this.Precedence = 1;
		}
		internal EndMarkerToken(byte code) : base(code)
        {
			this.Data = new byte[]
			{
				code
			};
		}
	}
	/// <summary>
	/// Binary operators read from data keep Length 1, because the operator is only its code byte;
	/// the code constructor gives them a one-byte Data of their own.
	/// </summary>
	abstract class BinaryOperatorToken : PrecedenceToken {
		internal abstract object Evaluate(object p0, object p1);
		internal BinaryOperatorToken(byte[] data, ushort offset) : base(data, offset)
        {
			this.TokenKind = TokenTypes.BinaryOperator;
		}
		internal BinaryOperatorToken(byte code) : base(code) {
			this.Data = new byte[]
			{
				code
			};
			this.TokenKind = TokenTypes.BinaryOperator;
		}
	}
	class AddToken : BinaryOperatorToken {
		internal AddToken(byte[] data, ushort offset) : base(data, offset)
        {
		}
		internal AddToken() : base((byte)BIFFTOKENCODE.tAdd)
        {
			this.Precedence = 4;
		}
		internal override object Evaluate(object arg1, object arg2)
        {
			object obj = (!(arg1 is OperandToken)) ? arg1 : ((OperandToken)arg1).GetValue();
			object value = (!(arg2 is OperandToken)) ? arg2 : ((OperandToken)arg2).GetValue();
			return System.Convert.ToDouble(value) + System.Convert.ToDouble(obj);
		}
		public override string ToString()
		{
			return "+";
		}
	}
	class SubtractToken : BinaryOperatorToken {
		internal SubtractToken(byte[] data, ushort offset) : base(data, offset)
		{
		}
		internal SubtractToken() : base((byte)BIFFTOKENCODE.tSub)
		{
			this.Precedence = 4;
		}
		/// <summary>
		/// Evaluate(3, 10) gives 10 - 3 = 7, since arg2 is the value subtracted from.
		/// </summary>
		internal override object Evaluate(object arg1, object arg2)
        {
			object obj = (!(arg1 is OperandToken)) ? arg1 : ((OperandToken)arg1).GetValue();
			object value = (!(arg2 is OperandToken)) ? arg2 : ((OperandToken)arg2).GetValue();
			return System.Convert.ToDouble(value) - System.Convert.ToDouble(obj);
		}
		public override string ToString()
		{
			return "-";
		}
	}
}
