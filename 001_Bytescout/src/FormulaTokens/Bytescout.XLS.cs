/*
 * Models the tokens of a binary spreadsheet formula, each backed by a byte buffer whose first byte
 * is the token code. Operator tokens evaluate values and print their symbol, and reference tokens
 * decode and edit row, column and relative-flag fields in place in that buffer. Function,
 * attribute and parenthesis tokens expose their indexes and sizes. Each class can be built from a
 * shared buffer at an offset, and most can also build a fresh buffer of the fixed size that Length
 * records. Binary operators receive their arguments right operand first and unwrap operand tokens
 * through GetValue, while FormulaStack joins a pending text prefix onto the next pushed item.
 */
using System;
using System.Text;
using Bytescout.XLS.Formula;
namespace FormulaTokens
{
	internal class MultiplyOperator : BinaryOperatorToken
	{
		internal MultiplyOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		/// <summary>
		/// Builds a standalone token from its code alone; Precedence 5 puts multiply level with
		/// divide, below power (6) and above concatenation (3) and the comparisons (2).
		/// </summary>
		internal MultiplyOperator() : base((byte)BIFFTOKENCODE.tMul)
		{
			this.Precedence = 5;
		}
		internal override object Evaluate(object arg1, object arg2)
		{
			// arg1 is the right operand and arg2 the left; order does not matter for multiply, but
			// divide, power, concatenation and the ordering comparisons all use this same
			// convention.
			object right = ((arg1 is OperandToken) ? ((OperandToken)arg1).GetValue() : arg1);
			object left = ((arg2 is OperandToken) ? ((OperandToken)arg2).GetValue() : arg2);
			return System.Convert.ToDouble(left) * System.Convert.ToDouble(right);
		}
		public override string ToString()
		{
			return "*";
		}
	}

	internal class DivideOperator : BinaryOperatorToken
	{
		internal DivideOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal DivideOperator() : base((byte)BIFFTOKENCODE.tDiv)
		{
			this.Precedence = 5;
		}
		internal override object Evaluate(object arg1, object arg2)
		{
			object right = ((arg1 is OperandToken) ? ((OperandToken)arg1).GetValue() : arg1);
			object left = ((arg2 is OperandToken) ? ((OperandToken)arg2).GetValue() : arg2);
			// Double arithmetic means a zero right operand gives Infinity or NaN instead of
			// throwing; e.g. arg1 = 4, arg2 = 12 yields 12 / 4 = 3.
			return System.Convert.ToDouble(left) / System.Convert.ToDouble(right);
		}
		public override string ToString()
		{
			return "/";
		}
	}

	internal class PowerOperator : BinaryOperatorToken
	{
		internal PowerOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal PowerOperator() : base((byte)BIFFTOKENCODE.tPower)
		{
			// Precedence 6 is the highest among the binary operators in this file.
			this.Precedence = 6;
		}
		internal override object Evaluate(object arg1, object arg2)
		{
			object right = ((arg1 is OperandToken) ? ((OperandToken)arg1).GetValue() : arg1);
			object left = ((arg2 is OperandToken) ? ((OperandToken)arg2).GetValue() : arg2);
			// Example: arg1 = 3, arg2 = 2 gives Math.Pow(2, 3) = 8, because arg2 is the base.
			return System.Math.Pow(System.Convert.ToDouble(left), System.Convert.ToDouble(right));
		}
		public override string ToString()
		{
			return "^";
		}
	}

	internal class ConcatOperator : BinaryOperatorToken
	{
		internal ConcatOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal ConcatOperator() : base((byte)BIFFTOKENCODE.tConcat)
		{
			this.Precedence = 3;
		}
		internal override object Evaluate(object arg1, object arg2)
		{
			object right = ((arg1 is OperandToken) ? ((OperandToken)arg1).GetValue() : arg1);
			object left = ((arg2 is OperandToken) ? ((OperandToken)arg2).GetValue() : arg2);
			// Convert.ToString turns each side into text, a null becoming the empty string; e.g.
			// arg1 = "b", arg2 = "a" yields "ab".
			return System.Convert.ToString(left) + System.Convert.ToString(right);
		}
		public override string ToString()
		{
			return "&";
		}
	}

	internal class LessThanOperator : BinaryOperatorToken
	{
		internal LessThanOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal LessThanOperator() : base((byte)BIFFTOKENCODE.tLT)
		{
			this.Precedence = 2;
		}
		internal override object Evaluate(object arg1, object arg2)
		{
			object right = ((arg1 is OperandToken) ? ((OperandToken)arg1).GetValue() : arg1);
			object left = ((arg2 is OperandToken) ? ((OperandToken)arg2).GetValue() : arg2);
			// Ordering comparisons always compare as doubles, so text operands must parse as
			// numbers; e.g. arg1 = 5, arg2 = 3 tests 3 < 5 and returns true.
			return System.Convert.ToDouble(left) < System.Convert.ToDouble(right);
		}
		public override string ToString()
		{
			return "<";
		}
	}

	internal class LessOrEqualOperator : BinaryOperatorToken
	{
		internal LessOrEqualOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal LessOrEqualOperator() : base((byte)BIFFTOKENCODE.tLE)
		{
			this.Precedence = 2;
		}
		internal override object Evaluate(object arg1, object arg2)
		{
			object right = ((arg1 is OperandToken) ? ((OperandToken)arg1).GetValue() : arg1);
			object left = ((arg2 is OperandToken) ? ((OperandToken)arg2).GetValue() : arg2);
			// Returns a boxed bool; with arg1 = arg2 = 2 this gives true where LessThanOperator
			// gives false.
			return System.Convert.ToDouble(left) <= System.Convert.ToDouble(right);
		}
		public override string ToString()
		{
			return "<=";
		}
	}

	internal class EqualOperator : BinaryOperatorToken
	{
		internal EqualOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal EqualOperator() : base((byte)BIFFTOKENCODE.tEQ)
		{
			this.Precedence = 2;
		}
		internal override object Evaluate(object arg1, object arg2)
		{
			object right = ((arg1 is OperandToken) ? ((OperandToken)arg1).GetValue() : arg1);
			object left = ((arg2 is OperandToken) ? ((OperandToken)arg2).GetValue() : arg2);
			// Equality uses Equals on the boxed values, so 1 (int) and 1.0 (double) compare
			// unequal, unlike the numeric conversion used by the ordering operators. A null on
			// either side yields a boolean.
			return object.Equals(right, left);
		}
		public override string ToString()
		{
			return "=";
		}
	}

	internal class GreaterOrEqualOperator : BinaryOperatorToken
	{
		internal GreaterOrEqualOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal GreaterOrEqualOperator() : base((byte)BIFFTOKENCODE.tGE)
		{
			this.Precedence = 2;
		}
		internal override object Evaluate(object arg1, object arg2)
		{
			object right = ((arg1 is OperandToken) ? ((OperandToken)arg1).GetValue() : arg1);
			object left = ((arg2 is OperandToken) ? ((OperandToken)arg2).GetValue() : arg2);
			return System.Convert.ToDouble(left) >= System.Convert.ToDouble(right);
		}
		public override string ToString()
		{
			return ">=";
		}
	}

	internal class GreaterThanOperator : BinaryOperatorToken
	{
		internal GreaterThanOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal GreaterThanOperator() : base((byte)BIFFTOKENCODE.tGT)
		{
			this.Precedence = 2;
		}
		internal override object Evaluate(object arg1, object arg2)
		{
			object right = ((arg1 is OperandToken) ? ((OperandToken)arg1).GetValue() : arg1);
			object left = ((arg2 is OperandToken) ? ((OperandToken)arg2).GetValue() : arg2);
			// Example: arg1 = 5, arg2 = 3 tests 3 > 5 and returns false.
			return System.Convert.ToDouble(left) > System.Convert.ToDouble(right);
		}
		public override string ToString()
		{
			return ">";
		}
	}

	internal class NotEqualOperator : BinaryOperatorToken
	{
		internal NotEqualOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal NotEqualOperator() : base((byte)BIFFTOKENCODE.tNE)
		{
			this.Precedence = 2;
		}
		internal override object Evaluate(object arg1, object arg2)
		{
			object right = ((arg1 is OperandToken) ? ((OperandToken)arg1).GetValue() : arg1);
			object left = ((arg2 is OperandToken) ? ((OperandToken)arg2).GetValue() : arg2);
			// Like EqualOperator, this uses the static object.Equals, so it tolerates null on
			// either side.
			return !object.Equals(left, right);
		}
		public override string ToString()
		{
			return "<>";
		}
	}

	/// <summary>
	/// Built only from parsed bytes, since there is no code-only constructor, and it sets no
	/// Precedence itself; Evaluate returns null, so only its text form is produced.
	/// </summary>
	internal class IntersectOperator : BinaryOperatorToken
	{
		internal IntersectOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal override object Evaluate(object arg1, object arg2)
		{
			return null;
		}
		public override string ToString()
		{
			return " ";
		}
	}

	/// <summary>
	/// Same shape as IntersectOperator: evaluation returns null and the token prints as a comma.
	/// </summary>
	internal class UnionOperator : BinaryOperatorToken
	{
		internal UnionOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal override object Evaluate(object arg1, object arg2)
		{
			return null;
		}
		public override string ToString()
		{
			return ",";
		}
	}

	internal class RangeOperator : BinaryOperatorToken
	{
		internal RangeOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal override object Evaluate(object arg1, object arg2)
		{
			return null;
		}
		public override string ToString()
		{
			return ":";
		}
	}

	/// <summary>
	/// Base for one-operand operators; Evaluate takes a single argument that may be an operand
	/// token or an already computed value.
	/// </summary>
	internal abstract class UnaryOperatorToken : PrecedenceToken
	{
		internal abstract object Evaluate(object arg1);
		internal UnaryOperatorToken(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
			base.TokenKind = Bytescout.XLS.Formula.TokenTypes.UnaryOperator;
		}
		/// <summary>
		/// The code-only constructor gives the token a one-byte buffer holding just the code, as
		/// these operators carry no payload.
		/// </summary>
		internal UnaryOperatorToken(global::System.Byte code) : base(code)
		{
			this.Data = new byte[]
			{
				code
			};
			base.TokenKind = Bytescout.XLS.Formula.TokenTypes.UnaryOperator;
		}
	}

	internal class UnaryPlusOperator : UnaryOperatorToken
	{
		internal UnaryPlusOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		/// <summary>
		/// Precedence 8 ranks unary plus and minus above percent (7) and every binary operator.
		/// </summary>
		internal UnaryPlusOperator() : base((byte)BIFFTOKENCODE.tUplus)
		{
			this.Precedence = 8;
		}
		/// <summary>
		/// Only an operand token is converted to double; any other value is returned unchanged, so
		/// a string argument stays a string, unlike NegateOperator, which converts in both
		/// branches.
		/// </summary>
		internal override object Evaluate(object arg1)
		{
			if (arg1 is OperandToken)
			{
				return System.Convert.ToDouble(((OperandToken)arg1).GetValue());
			}
			return arg1;
		}
		public override string ToString()
		{
			return "+";
		}
	}

	internal class NegateOperator : UnaryOperatorToken
	{
		internal NegateOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal NegateOperator() : base((byte)BIFFTOKENCODE.tUminus)
		{
			this.Precedence = 8;
		}
		internal override object Evaluate(object arg1)
		{
			if (arg1 is OperandToken)
			{
				return -System.Convert.ToDouble(((OperandToken)arg1).GetValue());
			}
			return -System.Convert.ToDouble(arg1);
		}
		public override string ToString()
		{
			return "-";
		}
	}

	internal class PercentOperator : UnaryOperatorToken
	{
		internal PercentOperator(global::System.Byte[] data, global::System.UInt16 offset) : base(data, offset)
		{
		}
		internal PercentOperator() : base((byte)BIFFTOKENCODE.tPercent)
		{
			// Precedence 7 sits between the unary sign operators (8) and power (6).
			this.Precedence = 7;
		}
		internal override object Evaluate(object arg1)
		{
			if (arg1 is OperandToken)
			{
				// Divides by 100, e.g. 50 becomes 0.5.
				return System.Convert.ToDouble(((OperandToken)arg1).GetValue()) / 100.0;
			}
			return System.Convert.ToDouble(arg1) / 100.0;
		}
		public override string ToString()
		{
			return "%";
		}
	}

	/// <summary>
	/// A 5-byte name reference whose 16-bit field at byte 1 stores the name index one-based.
	/// </summary>
	internal class DefinedNameToken : OperandToken
	{
		internal DefinedNameToken(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 5;
		}
		public ushort NameIndex
		{
			get
			{
				// Converts to zero-based: a stored 1 gives 0, and a stored 0 wraps through the
				// ushort cast to 65535.
				return (ushort)(base.ReadUInt16((ushort)1) - 1u);
			}
		}
		internal override object GetValue()
		{
			return null;
		}
		public override string ToString()
		{
			return string.Empty;
		}
	}

	/// <summary>
	/// A single-cell reference in a 5-byte token: code, a zero-based 16-bit row at byte 1, and a
	/// 16-bit column word at byte 3 whose low 8 bits hold the column, bit 15 the relative-row flag
	/// and bit 14 the relative-column flag.
	/// </summary>
	internal class CellReference : OperandToken
	{
		private Bytescout.XLS.Worksheet worksheet;
		/// <summary>
		/// Returned by GetValue; nothing here computes it, so it stays null until other code
		/// assigns it.
		/// </summary>
		internal object CachedValue;
		public uint Row
		{
			get
			{
				// Setters write at Offset plus the same position the getter passes to ReadUInt16,
				// so edits change the shared buffer in place.
				return base.ReadUInt16((ushort)1);
			}
			set
			{
				// The value is cast to ushort, so rows above 65535 keep only their low 16 bits.
				System.BitConverter.GetBytes((ushort)value).CopyTo(base.Data, this.Offset + 1);
			}
		}
		public uint Col
		{
			get
			{
				return base.ReadUInt16((ushort)3) & 255u;
			}
			set
			{
				// Keeps the high byte (both flags and bits 8-13) and adds the column into the
				// cleared low byte; the value must stay within 0-255 or it carries into the flag
				// bits. E.g. word 0xC003 set to column 5 becomes 0xC005.
				uint word = (base.ReadUInt16((ushort)3) & 65280u) + value;
				System.BitConverter.GetBytes((ushort)word).CopyTo(base.Data, this.Offset + 3);
			}
		}
		public bool RelativeRow
		{
			get
			{
				if ((base.ReadUInt16((ushort)3) & 32768u) == 32768u)
				{
					return true;
				}
				return false;
			}
			set
			{
				// Mask 32767 clears bit 15, and 32768 is added back when true, leaving the column
				// and the other flag untouched.
				uint word = (base.ReadUInt16((ushort)3) & 32767u) + (uint)(value ? 32768 : 0);
				System.BitConverter.GetBytes((ushort)word).CopyTo(base.Data, this.Offset + 3);
			}
		}
		public bool RelativeCol
		{
			get
			{
				if ((base.ReadUInt16((ushort)3) & 16384u) == 16384u)
				{
					return true;
				}
				return false;
			}
			set
			{
				// Mask 49151 clears only bit 14, the relative-column flag, before 16384 is
				// optionally added.
				uint word = (base.ReadUInt16((ushort)3) & 49151u) + (uint)(value ? 16384 : 0);
				System.BitConverter.GetBytes((ushort)word).CopyTo(base.Data, this.Offset + 3);
			}
		}
		public Bytescout.XLS.Worksheet Sheet
		{
			get
			{
				return this.worksheet;
			}
			set
			{
				this.worksheet = value;
			}
		}
		internal CellReference(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 5;
		}
		/// <summary>
		/// rowCol supplies 4 bytes: the first two become the row and the next two the column word,
		/// flags included; a shorter array makes Array.Copy throw.
		/// </summary>
		internal CellReference(byte[] rowCol) : base((byte)BIFFTOKENCODE.tRefV)
		{
			this.Length = 5;
			this.Data = new byte[5];
			this.Data[0] = (byte)BIFFTOKENCODE.tRefV;
			Array.Copy(rowCol, 0, this.Data, 1, 4);
		}
		internal override object GetValue()
		{
			return this.CachedValue;
		}
		public override string ToString()
		{
			StringBuilder stringBuilder = new StringBuilder();
			// An absolute column or row gets a '$' prefix, and the row prints one-based, so Row 4
			// with the absolute flag prints '$5' after the column name.
			if (!this.RelativeCol)
			{
				stringBuilder.Append("$");
			}
			stringBuilder.Append(FormulaConverter.ColumnName(this.Col));
			if (!this.RelativeRow)
			{
				stringBuilder.Append("$");
			}
			stringBuilder.Append((this.Row + 1u).ToString());
			return stringBuilder.ToString();
		}
	}

	/// <summary>
	/// A rectangular reference in a 9-byte token: first and last row at bytes 1 and 3, then first
	/// and last column words at bytes 5 and 7, each word packing the column in its low byte and the
	/// relative-row and relative-column flags in bits 15 and 14.
	/// </summary>
	internal class AreaReference : OperandToken
	{
		private Bytescout.XLS.Worksheet worksheet;
		public uint FirstRow
		{
			get
			{
				return base.ReadUInt16((ushort)1);
			}
			set
			{
				System.BitConverter.GetBytes((ushort)value).CopyTo(base.Data, this.Offset + 1);
			}
		}
		public uint LastRow
		{
			get
			{
				return base.ReadUInt16((ushort)3);
			}
			set
			{
				System.BitConverter.GetBytes((ushort)value).CopyTo(base.Data, this.Offset + 3);
			}
		}
		public uint FirstCol
		{
			get
			{
				return base.ReadUInt16((ushort)5) & 255u;
			}
			set
			{
				uint word = (base.ReadUInt16((ushort)5) & 65280u) + value;
				System.BitConverter.GetBytes((ushort)word).CopyTo(base.Data, this.Offset + 5);
			}
		}
		public uint LastCol
		{
			get
			{
				return base.ReadUInt16((ushort)7) & 255u;
			}
			set
			{
				uint word = (base.ReadUInt16((ushort)7) & 65280u) + value;
				System.BitConverter.GetBytes((ushort)word).CopyTo(base.Data, this.Offset + 7);
			}
		}
		public bool RelativeFirstRow
		{
			get
			{
				if ((base.ReadUInt16((ushort)5) & 32768u) == 32768u)
				{
					return true;
				}
				return false;
			}
		}
		public bool RelativeLastRow
		{
			get
			{
				if ((base.ReadUInt16((ushort)7) & 32768u) == 32768u)
				{
					return true;
				}
				return false;
			}
		}
		public bool RelativeFirstCol
		{
			get
			{
				if ((base.ReadUInt16((ushort)5) & 16384u) == 16384u)
				{
					return true;
				}
				return false;
			}
		}
		public bool RelativeLastCol
		{
			get
			{
				if ((base.ReadUInt16((ushort)7) & 16384u) == 16384u)
				{
					return true;
				}
				return false;
			}
		}
		public Bytescout.XLS.Worksheet Sheet
		{
			get
			{
				return this.worksheet;
			}
			set
			{
				this.worksheet = value;
			}
		}
		internal AreaReference(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 9;
		}
		/// <summary>
		/// Copies the whole area array after the code byte; it should hold the 8 payload bytes in
		/// this class's order, and a longer array makes CopyTo throw.
		/// </summary>
		internal AreaReference(byte[] area) : base((byte)BIFFTOKENCODE.tAreaV)
		{
			this.Length = 9;
			this.Data = new byte[9];
			this.Data[0] = (byte)BIFFTOKENCODE.tAreaV;
			((Array)area).CopyTo(this.Data, 1);
		}
		/// <summary>
		/// Interleaves two 4-byte cell blocks (row, then column word) into area order: first row,
		/// last row, first column word, last column word.
		/// </summary>
		internal AreaReference(byte[] first, byte[] Last) : base((byte)BIFFTOKENCODE.tAreaV)
		{
			this.Length = 9;
			this.Data = new byte[9];
			this.Data[0] = (byte)BIFFTOKENCODE.tAreaV;
			Array.Copy(first, 0, this.Data, 1, 2);
			Array.Copy(Last, 0, this.Data, 3, 2);
			Array.Copy(first, 2, this.Data, 5, 2);
			Array.Copy(Last, 2, this.Data, 7, 2);
		}
		internal override object GetValue()
		{
			return null;
		}
		public override string ToString()
		{
			// Rows 0 through 65535 mean whole columns, so row numbers are omitted; columns 0
			// through 255 mean whole rows, so column names are omitted. E.g. rows 0-4 across all
			// columns with relative flags print '1:5', and if both ranges are full only ':'
			// remains.
			bool flag = this.FirstRow == 0u && this.LastRow == 65535u;
			bool flag2 = this.FirstCol == 0u && this.LastCol == 255u;
			StringBuilder stringBuilder = new StringBuilder();
			if (!flag2)
			{
				if (!this.RelativeFirstCol)
				{
					stringBuilder.Append("$");
				}
				stringBuilder.Append(FormulaConverter.ColumnName(this.FirstCol));
			}
			if (!flag)
			{
				if (!this.RelativeFirstRow)
				{
					stringBuilder.Append("$");
				}
				stringBuilder.Append((this.FirstRow + 1u).ToString());
			}
			stringBuilder.Append(":");
			if (!flag2)
			{
				if (!this.RelativeLastCol)
				{
					stringBuilder.Append("$");
				}
				stringBuilder.Append(FormulaConverter.ColumnName(this.LastCol));
			}
			if (!flag)
			{
				if (!this.RelativeLastRow)
				{
					stringBuilder.Append("$");
				}
				stringBuilder.Append((this.LastRow + 1u).ToString());
			}
			return stringBuilder.ToString();
		}
	}

	/// <summary>
	/// A 7-byte token with data stored elsewhere in the buffer; AddDataPos must be set before
	/// AddDataSize is read, as itemSize is otherwise 0.
	/// </summary>
	internal class ExtraDataToken : OperandToken
	{
		private ushort itemPos;
		private ushort itemSize;
		public ushort AddDataPos
		{
			set
			{
				this.itemPos = value;
				// Reads a 16-bit count at the absolute buffer position given, not relative to
				// Offset, and sizes the data as 8 bytes per item plus the 2-byte count; e.g. a
				// count of 3 gives 26.
				ushort num = System.BitConverter.ToUInt16(this.Data, (int)this.itemPos);
				this.itemSize = (ushort)(8 * num + 2);
			}
		}
		public ushort AddDataSize
		{
			get
			{
				return this.itemSize;
			}
		}
		internal ExtraDataToken(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 7;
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

	/// <summary>
	/// Its value is the REF formula error constant, whereas AreaErrorToken, the 9-byte area form,
	/// returns null although it prints the same text.
	/// </summary>
	internal class RefErrorToken : OperandToken
	{
		internal RefErrorToken(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 5;
		}
		internal override object GetValue()
		{
			return Bytescout.XLS.Constants.FORMULAERROR.REF;
		}
		public override string ToString()
		{
			return "#REF!";
		}
	}

	internal class AreaErrorToken : OperandToken
	{
		internal AreaErrorToken(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 9;
		}
		internal override object GetValue()
		{
			return null;
		}
		public override string ToString()
		{
			return "#REF!";
		}
	}

	/// <summary>
	/// Reuses CellReference's 5-byte layout and behaviour unchanged; only the type differs.
	/// </summary>
	internal class SharedCellReference : CellReference
	{
		internal SharedCellReference(byte[] data, ushort offset) : base(data, offset)
		{
		}
	}

	/// <summary>
	/// Reuses AreaReference's 9-byte layout and behaviour unchanged.
	/// </summary>
	internal class SharedAreaReference : AreaReference
	{
		internal SharedAreaReference(byte[] data, ushort offset) : base(data, offset)
		{
		}
	}

	/// <summary>
	/// A 7-byte token: a raw 16-bit REF index at byte 1 and a one-based name index at byte 3, which
	/// NameIndex turns zero-based by subtracting 1.
	/// </summary>
	internal class ExternalNameToken : OperandToken
	{
		internal ExternalNameToken(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 7;
		}
		public ushort REFIndex
		{
			get
			{
				return (ushort)base.ReadUInt16((ushort)1);
			}
		}
		public ushort NameIndex
		{
			get
			{
				return (ushort)(base.ReadUInt16((ushort)3) - 1u);
			}
		}
		internal override object GetValue()
		{
			return null;
		}
		public override string ToString()
		{
			return string.Empty;
		}
	}

	/// <summary>
	/// A 7-byte cell reference that adds a 16-bit REF index at byte 1, moving the row to byte 3 and
	/// the column word to byte 5, with the same flag bits as CellReference.
	/// </summary>
	internal class Cell3DReference : OperandToken
	{
		internal Cell3DReference(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 7;
		}
		/// <summary>
		/// arg_rowCol is copied whole after the REF index, so it must be at most 4 bytes.
		/// </summary>
		internal Cell3DReference(ushort arg_ref, byte[] arg_rowCol) : base((byte)BIFFTOKENCODE.tRef3dR)
		{
			this.Length = 7;
			this.Data = new byte[7];
			this.Data[0] = (byte)BIFFTOKENCODE.tRef3dR;
			System.BitConverter.GetBytes(arg_ref).CopyTo(this.Data, 1);
			((Array)arg_rowCol).CopyTo(this.Data, 3);
		}
		public ushort REFIndex
		{
			get
			{
				return (ushort)base.ReadUInt16((ushort)1);
			}
		}
		public uint Row
		{
			get
			{
				return base.ReadUInt16((ushort)3);
			}
			set
			{
				System.BitConverter.GetBytes((ushort)value).CopyTo(base.Data, this.Offset + 3);
			}
		}
		public uint Col
		{
			get
			{
				return base.ReadUInt16((ushort)5) & 255u;
			}
			set
			{
				uint word = (base.ReadUInt16((ushort)5) & 65280u) + value;
				System.BitConverter.GetBytes((ushort)word).CopyTo(base.Data, this.Offset + 5);
			}
		}
		public bool RelativeRow
		{
			get
			{
				if ((base.ReadUInt16((ushort)5) & 32768u) == 32768u)
				{
					return true;
				}
				return false;
			}
		}
		public bool RelativeCol
		{
			get
			{
				if ((base.ReadUInt16((ushort)5) & 16384u) == 16384u)
				{
					return true;
				}
				return false;
			}
		}
		internal override object GetValue()
		{
			return null;
		}
		/// <summary>
		/// Prints only the cell part, in the same form as CellReference; REFIndex does not appear
		/// in the text.
		/// </summary>
		public override string ToString()
		{
			StringBuilder stringBuilder = new StringBuilder();
			if (!this.RelativeCol)
			{
				stringBuilder.Append("$");
			}
			stringBuilder.Append(FormulaConverter.ColumnName(this.Col));
			if (!this.RelativeRow)
			{
				stringBuilder.Append("$");
			}
			stringBuilder.Append((this.Row + 1u).ToString());
			return stringBuilder.ToString();
		}
	}

	/// <summary>
	/// An 11-byte area reference: REF index at byte 1, first and last row at bytes 3 and 5, first
	/// and last column words at bytes 7 and 9.
	/// </summary>
	internal class Area3DReference : OperandToken
	{
		internal Area3DReference(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 11;
		}
		/// <summary>
		/// arg_rowCol must hold at most the 8 area bytes, in the row, row, column word, column word
		/// order.
		/// </summary>
		internal Area3DReference(ushort arg_ref, byte[] arg_rowCol) : base((byte)BIFFTOKENCODE.tArea3dR)
		{
			this.Length = 11;
			this.Data = new byte[11];
			this.Data[0] = (byte)BIFFTOKENCODE.tArea3dR;
			System.BitConverter.GetBytes(arg_ref).CopyTo(this.Data, 1);
			((Array)arg_rowCol).CopyTo(this.Data, 3);
		}
		public ushort REFIndex
		{
			get
			{
				return (ushort)base.ReadUInt16((ushort)1);
			}
		}
		public uint FirstRow
		{
			get
			{
				return base.ReadUInt16((ushort)3);
			}
			set
			{
				System.BitConverter.GetBytes((ushort)value).CopyTo(base.Data, this.Offset + 3);
			}
		}
		public uint LastRow
		{
			get
			{
				return base.ReadUInt16((ushort)5);
			}
			set
			{
				System.BitConverter.GetBytes((ushort)value).CopyTo(base.Data, this.Offset + 5);
			}
		}
		public uint FirstCol
		{
			get
			{
				return base.ReadUInt16((ushort)7) & 255u;
			}
			set
			{
				uint word = (base.ReadUInt16((ushort)7) & 65280u) + value;
				System.BitConverter.GetBytes((ushort)word).CopyTo(base.Data, this.Offset + 7);
			}
		}
		public uint LastCol
		{
			get
			{
				return base.ReadUInt16((ushort)9) & 255u;
			}
			set
			{
				uint word = (base.ReadUInt16((ushort)9) & 65280u) + value;
				System.BitConverter.GetBytes((ushort)word).CopyTo(base.Data, this.Offset + 9);
			}
		}
		public bool RelativeFirstRow
		{
			get
			{
				if ((base.ReadUInt16((ushort)7) & 32768u) == 32768u)
				{
					return true;
				}
				return false;
			}
		}
		public bool RelativeLastRow
		{
			get
			{
				if ((base.ReadUInt16((ushort)9) & 32768u) == 32768u)
				{
					return true;
				}
				return false;
			}
		}
		public bool RelativeFirstCol
		{
			get
			{
				if ((base.ReadUInt16((ushort)7) & 16384u) == 16384u)
				{
					return true;
				}
				return false;
			}
		}
		public bool RelativeLastCol
		{
			get
			{
				if ((base.ReadUInt16((ushort)9) & 16384u) == 16384u)
				{
					return true;
				}
				return false;
			}
		}
		internal override object GetValue()
		{
			return null;
		}
		public override string ToString()
		{
			// Same whole-row and whole-column shortening as AreaReference, again without any sheet
			// text.
			bool flag = this.FirstRow == 0u && this.LastRow == 65535u;
			bool flag2 = this.FirstCol == 0u && this.LastCol == 255u;
			StringBuilder stringBuilder = new StringBuilder();
			if (!flag2)
			{
				if (!this.RelativeFirstCol)
				{
					stringBuilder.Append("$");
				}
				stringBuilder.Append(FormulaConverter.ColumnName(this.FirstCol));
			}
			if (!flag)
			{
				if (!this.RelativeFirstRow)
				{
					stringBuilder.Append("$");
				}
				stringBuilder.Append((this.FirstRow + 1u).ToString());
			}
			stringBuilder.Append(":");
			if (!flag2)
			{
				if (!this.RelativeLastCol)
				{
					stringBuilder.Append("$");
				}
				stringBuilder.Append(FormulaConverter.ColumnName(this.LastCol));
			}
			if (!flag)
			{
				if (!this.RelativeLastRow)
				{
					stringBuilder.Append("$");
				}
				stringBuilder.Append((this.LastRow + 1u).ToString());
			}
			return stringBuilder.ToString();
		}
	}

	/// <summary>
	/// Keeps the REF index readable while printing '#REF!'; GetValue returns null here, unlike
	/// RefErrorToken.
	/// </summary>
	internal class Ref3DErrorToken : OperandToken
	{
		internal Ref3DErrorToken(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 7;
		}
		public ushort REFIndex
		{
			get
			{
				return (ushort)base.ReadUInt16((ushort)1);
			}
		}
		internal override object GetValue()
		{
			return null;
		}
		public override string ToString()
		{
			return "#REF!";
		}
	}

	/// <summary>
	/// The 11-byte area form of Ref3DErrorToken, sized like Area3DReference.
	/// </summary>
	internal class Area3DErrorToken : OperandToken
	{
		internal Area3DErrorToken(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 11;
		}
		public ushort REFIndex
		{
			get
			{
				return (ushort)base.ReadUInt16((ushort)1);
			}
		}
		internal override object GetValue()
		{
			return null;
		}
		public override string ToString()
		{
			return "#REF!";
		}
	}

	/// <summary>
	/// Both constructors tag the token as a function operator; the code-only one leaves Data for
	/// the subclass to build.
	/// </summary>
	internal abstract class FunctionBaseToken : PrecedenceToken
	{
		internal FunctionBaseToken(byte[] data, ushort offset) : base(data, offset)
		{
			base.TokenKind = Bytescout.XLS.Formula.TokenTypes.FunctionOperator;
		}
		internal FunctionBaseToken(byte code) : base(code)
		{
			base.TokenKind = Bytescout.XLS.Formula.TokenTypes.FunctionOperator;
		}
	}

	/// <summary>
	/// A 3-byte call of a function with a fixed argument count: code plus a 16-bit function index
	/// at byte 1.
	/// </summary>
	internal class FixedFunctionToken : FunctionBaseToken
	{
		private ushort nameIndex;
		public ushort FuncIndex
		{
			get
			{
				return this.nameIndex;
			}
		}
		internal FixedFunctionToken(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 3;
			// The index is cached when the token is built, so later writes to the buffer do not
			// change FuncIndex.
			this.nameIndex = (ushort)base.ReadUInt16((ushort)1);
		}
		internal FixedFunctionToken(ushort nameIndex) : base((byte)BIFFTOKENCODE.tFuncV)
		{
			this.Length = 3;
			this.Data = new byte[3];
			this.Data[0] = (byte)BIFFTOKENCODE.tFuncV;
			System.BitConverter.GetBytes(nameIndex).CopyTo(this.Data, 1);
			this.nameIndex = nameIndex;
		}
	}

	/// <summary>
	/// A 4-byte call with an explicit argument count: code, count byte, then a 16-bit function
	/// index at byte 2.
	/// </summary>
	internal class VariableFunctionToken : FunctionBaseToken
	{
		private ushort nameIndex;
		private byte nArg;
		public byte NArguments
		{
			get
			{
				return this.nArg;
			}
			set
			{
				// The buffer and the nArg field that the getter reads are both updated.
				this.Data[this.Offset + 1] = value;
				this.nArg = value;
			}
		}
		public ushort FuncIndex
		{
			get
			{
				return this.nameIndex;
			}
		}
		internal VariableFunctionToken(byte[] data, ushort offset) : base(data, offset)
		{
			this.Length = 4;
			// Only the low 7 bits of the count byte and the low 15 bits of the index are kept;
			// e.g. a count byte of 0x83 gives 3 arguments.
			this.nArg = (byte)(data[offset + 1] & 127);
			this.nameIndex = (ushort)(base.ReadUInt16((ushort)2) & 32767u);
		}
		internal VariableFunctionToken(ushort nameIndex) : base((byte)BIFFTOKENCODE.tFuncVarV)
		{
			this.Length = 4;
			this.Data = new byte[4];
			this.Data[0] = (byte)BIFFTOKENCODE.tFuncVarV;
			// The count byte is left 0, so NArguments reads 0 until set; the index is stored
			// without masking.
			System.BitConverter.GetBytes(nameIndex).CopyTo(this.Data, 2);
			this.nameIndex = nameIndex;
		}
	}

	internal abstract class SpecialTokenBase : BiffToken
	{
		internal SpecialTokenBase(byte[] data, ushort offset) : base(data, offset)
		{
			base.TokenKind = Bytescout.XLS.Formula.TokenTypes.Special;
		}
		internal SpecialTokenBase(byte code) : base(code)
		{
			this.Data = new byte[]
			{
				code
			};
			base.TokenKind = Bytescout.XLS.Formula.TokenTypes.Special;
		}
	}

	internal class ParenthesisToken : SpecialTokenBase
	{
		internal ParenthesisToken(byte[] data, ushort offset) : base(data, offset)
		{
		}
		internal ParenthesisToken() : base((byte)BIFFTOKENCODE.tParen)
		{
		}
	}

	internal class AttributeToken : SpecialTokenBase
	{
		private byte compareType;
		internal AttributeToken(byte[] data, ushort offset) : base(data, offset)
		{
			// The flag byte at byte 1 sets the size: 2 bytes for code and flags, 2 more for each
			// of bits 0, 1, 3, 4, 5 and 6, and for bit 2 a table of 2-byte entries whose count is
			// the 16-bit value at byte 2, plus 4 bytes; bit 7 adds nothing.
			this.compareType = data[offset + 1];
			this.Length = 2;
			if ((this.compareType & 1) == 1)
			{
				this.Length += 2;
			}
			if ((this.compareType & 2) == 2)
			{
				this.Length += 2;
			}
			if ((this.compareType & 4) == 4)
			{
				// Example: flags 4 with a count of 3 give 2 + 3 * 2 + 4 = 12 bytes.
				this.Length += (ushort)(base.ReadUInt16((ushort)2) * 2u + 4u);
			}
			if ((this.compareType & 8) == 8)
			{
				this.Length += 2;
			}
			if ((this.compareType & 16) == 16)
			{
				this.Length += 2;
			}
			if ((this.compareType & 32) == 32)
			{
				this.Length += 2;
			}
			if ((this.compareType & 64) == 64)
			{
				this.Length += 2;
			}
			// The mask 65 tests bits 0 and 6 together. When both are set, they share one 2-byte
			// payload, so 2 of the bytes added for them are taken back.
			if ((this.compareType & 65) == 65)
			{
				this.Length -= 2;
			}
		}
		public byte TypeFlag
		{
			get
			{
				return this.compareType;
			}
		}
		/// <summary>
		/// Index is relative to the token's start, so index 1 returns the flag byte.
		/// </summary>
		public byte ReadByte(ushort index)
		{
			return this.Data[this.Offset + index];
		}
	}

	/// <summary>
	/// A stack that can prepend text to the next pushed item; PendingPrefix applies to exactly one
	/// Push and is then cleared.
	/// </summary>
	internal class FormulaStack : System.Collections.Stack
	{
		internal string PendingPrefix = "";
		public override void Push(object obj)
		{
			if (this.PendingPrefix == "")
			{
				base.Push(obj);
				return;
			}
			// With a prefix pending, the stack receives a StringBuilder of prefix plus
			// obj.ToString() instead of obj itself, so readers get text, not the original token; a
			// null obj throws here.
			StringBuilder stringBuilder = new StringBuilder();
			stringBuilder.Append(this.PendingPrefix);
			stringBuilder.Append(obj.ToString());
			base.Push(stringBuilder);
			this.PendingPrefix = "";
		}
	}
}
