/*
 * Evaluates spreadsheet formula functions by number. FunctionTable maps a function index to an
 * XLSFunc entry. EvaluateFunction or EvaluateFunctionArgs pops that entry's arguments off an
 * operand stack into an object array and calls the entry's handler. This class has handlers for
 * COUNT, IF, ISNA, ISERROR and a set of one-argument math functions, and an entry whose Func is
 * null makes the evaluators throw BuiltInFuncException. The stack belongs to the caller: it must
 * push the arguments before the call, and it gets back the handler's boxed result.
 */
using System;
using System.Collections;
using Bytescout.XLS;
using Bytescout.XLS.Formula;
using Bytescout.XLS.Constants;

namespace FormulaTokens
{
	/// <summary>
	/// The only state is the static FunctionTable, so every method is called without an instance.
	/// Both evaluators use the position of an entry in that array as the function number.
	/// </summary>
	internal static class BuiltInFunctions
	{
		/// <summary>
		/// Looks up the entry at _index and pops func.MinPar values, putting the topmost stack
		/// value in slot 0. For example, with MinPar 2 and a stack pushed as x then y, the handler
		/// receives [y, x]. An _index past the table throws IndexOutOfRangeException, and a stack
		/// holding fewer values than MinPar makes Stack.Pop throw InvalidOperationException.
		/// </summary>
		public static object EvaluateFunction(UInt16 _index, Stack _lhs)
		{
            var func = FunctionTable[_index];
			// The null check runs before any Pop, so a function with no handler leaves the stack
			// untouched.
			if (func.Func == null)
			{
				throw new BuiltInFuncException();
			}
			// A MinPar of 0 gives an empty array and pops nothing.
			object[] variables = new Object[func.MinPar];

			for (int i = 0; i < func.MinPar; i++)
			{
				// Pop order fills slot 0 first, so slot 0 holds the value pushed last.
				variables[i] = (object)_lhs.Pop();
			}

			// The handler's return value passes straight back to the caller, still boxed as
			// object.
			return func.Func((object[])variables);
		}

		/// <summary>
		/// Does the same lookup, but takes the argument count from the caller rather than from the
		/// table, and fills the array from the last slot down so the arguments keep push order.
		/// With a stack pushed as a, b, c and _argCnt 3, the pops give c, b, a into slots 2, 1, 0,
		/// and the handler receives [a, b, c].
		/// </summary>
		public static object EvaluateFunctionArgs(UInt16 _index, UInt16 _argCnt, Stack _lhs)
		{
			var func = FunctionTable[_index];
			// As in EvaluateFunction, the check runs before any Pop, so a function with no handler
			// consumes no arguments.
			if (func.Func == null)
			{
				throw (new BuiltInFuncException());
			}
			// _argCnt is unsigned, so it can't be negative; 0 gives an empty array and the loop
			// body never runs.
			object[] variables = new Object[_argCnt];

			// The counter is an int, so counting down ends at -1; a UInt16 counter would wrap
			// around and never drop below zero.
			for (int i = _argCnt - 1; i >= 0; i--)
			{
				// The first pop, which is the value pushed last, lands in the highest slot.
				variables[i] = (object)_lhs.Pop();
			}

			return func.Func((object[])variables);
		}

		/// <summary>
		/// COUNT handler: tallies how many numeric values the arguments hold, looking through whole
		/// ranges, single cells, array constants and plain operands. The tally comes back as a
		/// boxed int, and with no arguments it is 0.
		/// </summary>
		public static object CountNumbers(object[] _obj)
        {
            int count = 0;
            for (int i = 0; i < _obj.Length; i++)
            {
                // Arguments are tested by runtime type in this order, and the first type that
                // matches decides how the argument is counted.
                if (_obj[i] is AreaReference)
                {
                    AreaReference area = (AreaReference)_obj[i];
                    // Both bounds are inclusive. An area with FirstRow 2, LastRow 4, FirstCol 0
                    // and LastCol 1 visits 3 × 2 = 6 cells, each read through the area's Sheet
                    // indexer as [row, column].
                    for (int j = (int)area.FirstRow; j <= area.LastRow; j++)
                    {
                        for (int k = (int)area.FirstCol; k <= area.LastCol; k++)
                        {
                            CellType Type = area.Sheet[j, k].cellType;
                            // Cells of any other type fall out of the switch without being
                            // counted.
                            switch (Type)
                            {
                                case CellType.FORMULA:
                                    // A formula cell counts only when its formulaResultType is 5;
                                    // every other result type is skipped.
                                    if (area.Sheet[j, k].formulaResultType == 5) count++;
                                    break;
                                // NUMBER and RK cells share one case, and both count as numbers.
                                case CellType.NUMBER:
                                case CellType.RK:
                                    count++;
                                    break;
                            }
                        }
                    }
                }
                else
                    if (_obj[i] is CellReference)
                    {
                        CellReference cell = (CellReference)_obj[i];
                        // Applies the same classification as the area loop to the single cell at
                        // Row, Col.
                        CellType Type = cell.Sheet[(int)cell.Row, (int)cell.Col].cellType;
                        switch (Type)
                        {
                            case CellType.FORMULA:
                                // The formula rule matches the area loop: the cell counts only
                                // when its formulaResultType is 5.
                                if (cell.Sheet[(int)cell.Row, (int)cell.Col].formulaResultType == 5) count++;
                                break;
                            case CellType.NUMBER:
                            case CellType.RK:
                                count++;
                                break;
                        }

                    }
                    else
                        if (_obj[i] is ArrayToken)
                        {
                            // The array constant's value is cast to a two-dimensional object
                            // array. j walks dimension 0 and k walks dimension 1, so each element
                            // is examined once.
                            object[,] ar = (object[,])((ArrayToken)_obj[i]).GetValue();
                            for (int j = 0; j < ar.GetLength(0); j++)
                                for (int k = 0; k < ar.GetLength(1); k++)
                                {
                                    // Classification uses the runtime type name of each element,
                                    // so only the listed primitive numeric types count. Strings
                                    // and booleans reach the default case and are skipped, and a
                                    // null element would throw at GetType.
                                    string Type = ar[j, k].GetType().Name;
                                    switch (Type)
                                    {
                                        case "Byte":
                                        case "SByte":
                                        case "Int16":
                                        case "UInt16":
                                        case "Int32":
                                        case "UInt32":
                                        case "Int64":
                                        case "UInt64":
                                        case "Single":
                                        case "Double":
                                            count++;
                                            break;
                                        default:
                                            break;
                                    }
                                }
                        }
                        else
                        {
                            // Any other argument is a single value: an OperandToken is unwrapped
                            // to its value first, and anything else is tested as it is.
                            object OO = _obj[i] is OperandToken ? ((OperandToken)_obj[i]).GetValue() : _obj[i];
                            // Error values are ruled out before conversion, so they never count.
                            if (!(OO is FORMULAERROR))
                            {
                                try { Convert.ToDouble(OO); }
                                catch { continue; }
                                count++;
                            }
                        }
    }
            // The count is returned boxed as an int, not a double.
            return count;
		}

		/// <summary>
		/// If(condition, then value, else value)
		/// </summary>
		public static object EvaluateIf(object[] _obj)
		{
			// The condition may arrive wrapped in an OperandToken and is unwrapped first.
			// Convert.ToBoolean treats any nonzero number as true and a null as false. For text it
			// accepts only "True" or "False", ignoring case, and throws FormatException for any
			// other string.
			object condition = (object)(_obj[0] is OperandToken ? ((OperandToken)_obj[0]).GetValue() : _obj[0]);
			if (Convert.ToBoolean(condition) == true)
			{
				// then value
				if (_obj[1] == null)
				{
					// A null then-argument yields 0 rather than null.
					return 0;
				}
				else
				{
					// A MissingArgToken in the then slot also yields 0.
					if (_obj[1] is MissingArgToken)
					{
						return 0;
					}
					else
					{
						// An operand token is unwrapped, so the caller gets the value itself; any
						// other object is returned unchanged.
						if (_obj[1] is OperandToken)
						{
							return ((OperandToken)_obj[1]).GetValue();
						}
						else
						{
							return (_obj[1]);
						}
					}
				}
			}
			else
			{
				// else value
				if (_obj.Length < 3)
				{
					// With only two arguments there is no else value, so a false condition returns
					// the boolean false rather than 0; for example, a condition of 0 with a then
					// value of 5 returns false.
					return false;
				}
				// The else slot follows the then slot's rules: null or MissingArgToken gives 0, an
				// OperandToken is unwrapped, and anything else passes through.
				if (_obj[2] == null)
				{
					return 0;
				}
				else
				{
					if (_obj[2] is MissingArgToken)
					{
						return 0;
					}
					else
					{
						if (_obj[2] is OperandToken)
						{
							// Unwrapping here, as in the then branch, keeps the result a plain
							// value whichever branch is taken.
							return ((OperandToken)_obj[2]).GetValue();
						}
						else
						{
							return (_obj[2]);
						}
					}
				}
			}
		}

		/// <summary>
		/// ISNA(value)
		/// </summary>
		public static object IsNotAvailable(object[] _obj)
		{
			// ISNA handler: unwraps an OperandToken argument and returns true only when the value
			// is the NA error. Any other error value, and any number or text, gives false.
			object value = (object)(_obj[0] is OperandToken ? ((OperandToken)_obj[0]).GetValue() : _obj[0]);
			// The type test comes first, so the cast to FORMULAERROR runs only on values that are
			// one.
			if (value is FORMULAERROR && (FORMULAERROR)value == FORMULAERROR.NA)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// ISERROR(value)
		/// </summary>
		public static object IsError(object[] _obj)
		{
			// ISERROR handler: unwraps the argument like ISNA, but any FORMULAERROR value, NA
			// included, returns true.
			object value = (object)(_obj[0] is OperandToken ? ((OperandToken)_obj[0]).GetValue() : _obj[0]);
			if (value is FORMULAERROR)
			{
				return true;
			}
			return false;
		}
		//SIN
		public static object Sin(object[] _obj)
		{
			// The trig handlers take the angle in radians and convert _obj[0] directly. They do
			// not unwrap an OperandToken as IF and ISNA do, so the element itself must be
			// convertible to double.
			return Math.Sin(Convert.ToDouble(_obj[0]));
		}
		//COS
		public static object Cos(object[] _obj)
		{
			return Math.Cos(Convert.ToDouble(_obj[0]));
		}
		//TAN
		public static object Tan(object[] _obj)
		{
			return Math.Tan(Convert.ToDouble(_obj[0]));
		}
		//ATAN
		public static object ArcTan(object[] _obj)
		{
			// Math.Atan returns a result between -π/2 and π/2.
			return Math.Atan(Convert.ToDouble(_obj[0]));
		}
		//PI
		public static object Pi(object[] _obj)
		{
			// The arguments are ignored, so the array may be empty.
			return Math.PI;
		}
		//SQRT
		public static object Sqrt(object[] _obj)
		{
			double value = Convert.ToDouble(_obj[0]);
			// A negative input returns the NUM error value instead of the NaN that Math.Sqrt would
			// give. For example, -4 gives FORMULAERROR.NUM and 9 gives 3.
			if (value < 0) return FORMULAERROR.NUM;
			return Math.Sqrt(value);
		}
		//EXP
		public static object Exp(object[] _obj)
		{
			// Large inputs overflow to positive infinity, which is returned as it is; for example,
			// an input of 1000 gives infinity.
			return Math.Exp(Convert.ToDouble(_obj[0]));
		}
		//LN
		public static object Ln(object[] _obj)
		{
			// The input goes straight to Math.Log, so 0 returns negative infinity and a negative
			// number returns NaN. SQRT, by contrast, maps its bad input to an error value.
			return Math.Log(Convert.ToDouble(_obj[0]));
		}
		//LOG10
		public static object Log10(object[] _obj)
		{
			// Base-10 logarithm; for example, 1000 gives 3. As with LN, 0 gives negative infinity
			// and a negative input gives NaN.
			return Math.Log10(Convert.ToDouble(_obj[0]));
		}

        /// <summary>
        /// Lookup table indexed by function number. Both evaluators use the index directly as the
        /// array position, so each entry's place in the list is its number: COUNT sits at 0, IF at
        /// 1 and ISNA at 2. The "unsupported" entries hold positions so the entries after them keep
        /// their numbers, and inserting or removing any entry shifts every later one. Only the
        /// entries given a FunctionHandler here are wired to handlers in this class, and the
        /// evaluators throw BuiltInFuncException for any entry whose Func is null.
        /// </summary>
        public static XLSFunc[] FunctionTable = new XLSFunc[] 
           {
                new XLSFunc("COUNT",0,30, new FunctionHandler(BuiltInFunctions.CountNumbers))
               ,new XLSFunc("IF",2,3, new FunctionHandler(BuiltInFunctions.EvaluateIf))
               ,new XLSFunc("ISNA",1, new FunctionHandler(BuiltInFunctions.IsNotAvailable))
               ,new XLSFunc("ISERROR",1, new FunctionHandler(BuiltInFunctions.IsError))
               ,new XLSFunc("SUM",1,30)
               ,new XLSFunc("AVERAGE",1,30)
               ,new XLSFunc("MIN",1,30)
               ,new XLSFunc("MAX",1,30)
               ,new XLSFunc("ROW",0,1)
               ,new XLSFunc("COLUMN",0,1)
               ,new XLSFunc("NA")
               ,new XLSFunc("NPV",2,30)
               ,new XLSFunc("STDEV",1,30)
               ,new XLSFunc("DOLLAR",1,2)
               ,new XLSFunc("FIXED",1,3)
               ,new XLSFunc("SIN",1, new FunctionHandler(BuiltInFunctions.Sin))
               ,new XLSFunc("COS",1, new FunctionHandler(BuiltInFunctions.Cos))
               ,new XLSFunc("TAN",1, new FunctionHandler(BuiltInFunctions.Tan))
               ,new XLSFunc("ARCTAN",1, new FunctionHandler(BuiltInFunctions.ArcTan))
               ,new XLSFunc("PI",new FunctionHandler(BuiltInFunctions.Pi))
               ,new XLSFunc("SQRT",1, new FunctionHandler(BuiltInFunctions.Sqrt))
               ,new XLSFunc("EXP",1, new FunctionHandler(BuiltInFunctions.Exp))
               ,new XLSFunc("LN",1, new FunctionHandler(BuiltInFunctions.Ln))
               ,new XLSFunc("LOG10",1, new FunctionHandler(BuiltInFunctions.Log10))
               ,new XLSFunc("ABS",1)
               ,new XLSFunc("INT",1)
               ,new XLSFunc("SIGN",1)
               ,new XLSFunc("ROUND",2)
               ,new XLSFunc("LOOKUP",2,3)
               ,new XLSFunc("INDEX",2,4)
               ,new XLSFunc("REPT",2)
               ,new XLSFunc("MID",3)
               ,new XLSFunc("LEN",1)
               ,new XLSFunc("VALUE",1)
               ,new XLSFunc("TRUE")
               ,new XLSFunc("FALSE")
               ,new XLSFunc("AND",1,30)
               ,new XLSFunc("OR",1,30)
               ,new XLSFunc("NOT",1)
               ,new XLSFunc("MOD",2)
               ,new XLSFunc("DCOUNT",2,3)
               ,new XLSFunc("DSUM",3,3)
               ,new XLSFunc("DAVERAGE",3,3)
               ,new XLSFunc("DMIN",3,3)
               ,new XLSFunc("DMAX",3,3)
               ,new XLSFunc("DSTDEV",3,3)
               ,new XLSFunc("VAR",1,30)
               ,new XLSFunc("DVAR",3,3)
               ,new XLSFunc("TEXT",2)
               ,new XLSFunc("LINES",1,4)
               ,new XLSFunc("TREND",1,4)
               ,new XLSFunc("LOGEST",1,4)
               ,new XLSFunc("GROWTH",1,4)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("PV",3,5)
               ,new XLSFunc("FV",3,5)
               ,new XLSFunc("NPER",3,5)
               ,new XLSFunc("PMT",3,5)
               ,new XLSFunc("RATE",3,6)
               ,new XLSFunc("MIRR",3,3)
               ,new XLSFunc("IRR",1,2)
               ,new XLSFunc("RAND")
               ,new XLSFunc("MATCH",3,3)
               ,new XLSFunc("DATE",3,3)
               ,new XLSFunc("TIME",3,3)
               ,new XLSFunc("DAY",1)
               ,new XLSFunc("MONTH",1)
               ,new XLSFunc("YEAR",1)
               ,new XLSFunc("WEEKDAY",1,2)
               ,new XLSFunc("HOUR",1)
               ,new XLSFunc("MINUTE",1)
               ,new XLSFunc("SECOND",1)
               ,new XLSFunc("NOW")
               ,new XLSFunc("AREAS",1)
               ,new XLSFunc("ROWS",1)
               ,new XLSFunc("COLUMNS",1)
               ,new XLSFunc("OFFSET",3,5)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("SEARCH",2,3)
               ,new XLSFunc("TRANSPOSE",1)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("TYPE",1)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("ATAN2",2)
               ,new XLSFunc("ASIN",1)
               ,new XLSFunc("ACOS",1)
               ,new XLSFunc("CHOOSE",2,30)
               ,new XLSFunc("HLOOKUP",3,4)
               ,new XLSFunc("VLOOKUP",3,4)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("ISREF",1)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("LOG",1,2)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("CHAR",1)
               ,new XLSFunc("LOWER",1)
               ,new XLSFunc("UPPER",1)
               ,new XLSFunc("PROPER",1)
               ,new XLSFunc("LEFT",1,2)
               ,new XLSFunc("RIGHT",1,2)
               ,new XLSFunc("EXACT",2)
               ,new XLSFunc("TRIM",1)
               ,new XLSFunc("REPLACE",4)
               ,new XLSFunc("SUBSTITUTE",3,4)
               ,new XLSFunc("CODE",1)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("FIND",2,3)
               ,new XLSFunc("CELL",1,2)
               ,new XLSFunc("ISERR",1)
               ,new XLSFunc("ISTEXT",1)
               ,new XLSFunc("ISNUMBER",1)
               ,new XLSFunc("ISBLANK",1)
               ,new XLSFunc("T",1)
               ,new XLSFunc("N",1)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("DATEVALUE",1)
               ,new XLSFunc("TIMEVALUE",1)
               ,new XLSFunc("SLN",3)
               ,new XLSFunc("SYD",4)
               ,new XLSFunc("DDB",4,5)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("INDIRECT",1,2)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("CLEAN",1)
               ,new XLSFunc("MDETERM",1)
               ,new XLSFunc("MINVERSE",1)
               ,new XLSFunc("MMULT",2)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("IPMT",4,6)
               ,new XLSFunc("PPMT",4,6)
               ,new XLSFunc("COUNTA",1,30)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("PRODUCT",1,30)
               ,new XLSFunc("FACT",1)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("DPRODUCT",3)
               ,new XLSFunc("ISNONTEXT",1)
               ,new XLSFunc("STDEVP",1,30)
               ,new XLSFunc("VARP",1,30)
               ,new XLSFunc("DSTDEVP",3)
               ,new XLSFunc("DVARP",3)
               ,new XLSFunc("TRUNC",1,2)
               ,new XLSFunc("ISLOGICAL",1)
               ,new XLSFunc("DCOUNTA",3)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("USDOLLAR",1,2)
               ,new XLSFunc("FINDB",2,3)
               ,new XLSFunc("SEARCHB",2,3)
               ,new XLSFunc("REPLACEB",4)
               ,new XLSFunc("LEFTB",1,2)
               ,new XLSFunc("RIGHTB",1,2)
               ,new XLSFunc("MIDB",3)
               ,new XLSFunc("LENB",1)
               ,new XLSFunc("ROUNDUP",2)
               ,new XLSFunc("ROUNDDOWN",2)
               ,new XLSFunc("ASC",1)
               ,new XLSFunc("DBSC",1)
               ,new XLSFunc("RANK",1,3)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("ADDRESS",2,5)
               ,new XLSFunc("DAYS360",2,3)
               ,new XLSFunc("TODAY")
               ,new XLSFunc("VDB",5,7)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("MEDIAN",1,30)
               ,new XLSFunc("SUMPRODUCT",1,30)
               ,new XLSFunc("SINH",1)
               ,new XLSFunc("COSH",1)
               ,new XLSFunc("TANH",1)
               ,new XLSFunc("ASINH",1)
               ,new XLSFunc("ACOSH",1)
               ,new XLSFunc("ATANH",1)
               ,new XLSFunc("DGET",3)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("INFO",1)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("DB",4,5)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("FREQUENCY",2)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("EXTERN.CALL")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("ERROR.TYPE",1)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("AVEDEV",1,30)
               ,new XLSFunc("BETADIST",3,5)
               ,new XLSFunc("GAMMALN",1)
               ,new XLSFunc("BETAINV",3,5)
               ,new XLSFunc("BINOMDIST",4)
               ,new XLSFunc("CHIDIST",2)
               ,new XLSFunc("CHIINV",2)
               ,new XLSFunc("COMBIN",2)
               ,new XLSFunc("CONFIDENCE",3)
               ,new XLSFunc("CRITBINOM",3)
               ,new XLSFunc("EVEN",1)
               ,new XLSFunc("EXPONDIST",3)
               ,new XLSFunc("FDIST",3)
               ,new XLSFunc("FINV",3)
               ,new XLSFunc("FISHER",1)
               ,new XLSFunc("FISHERINV",1)
               ,new XLSFunc("FLOOR",2)
               ,new XLSFunc("GAMMADIST",4)
               ,new XLSFunc("GAMMAINV",3)
               ,new XLSFunc("CEILING",2)
               ,new XLSFunc("HYPGEOMVERT",4)
               ,new XLSFunc("LOGNORMDIST",3)
               ,new XLSFunc("LOGINV",3)
               ,new XLSFunc("NEGBINOMDIST",3)
               ,new XLSFunc("NORMDIST",4)
               ,new XLSFunc("NORMSDIST",1)
               ,new XLSFunc("NORMINV",3)
               ,new XLSFunc("MNORMSINV",1)
               ,new XLSFunc("STANDARDIZE",3)
               ,new XLSFunc("ODD",1)
               ,new XLSFunc("PERMUT",2)
               ,new XLSFunc("POISSON",3)
               ,new XLSFunc("TDIST",3)
               ,new XLSFunc("WEIBULL",4)
               ,new XLSFunc("SUMXMY2",2)
               ,new XLSFunc("SUMX2MY2",2)
               ,new XLSFunc("SUMX2PY2",2)
               ,new XLSFunc("CHITEST",2)
               ,new XLSFunc("CORREL",2)
               ,new XLSFunc("COVAR",2)
               ,new XLSFunc("FORECAST",3)
               ,new XLSFunc("FTEST",2)
               ,new XLSFunc("INTERCEPT",2)
               ,new XLSFunc("PEARSON",2)
               ,new XLSFunc("RSQ",2)
               ,new XLSFunc("STEYX",2)
               ,new XLSFunc("SLOPE",2)
               ,new XLSFunc("TTEST",4)
               ,new XLSFunc("PROB",3,4)
               ,new XLSFunc("DEVSQ",1,30)
               ,new XLSFunc("GEOMEAN",1,30)
               ,new XLSFunc("HARMEAN",1,30)
               ,new XLSFunc("SUMSQ",1,30)
               ,new XLSFunc("KURT",1,30)
               ,new XLSFunc("SKEW",1,30)
               ,new XLSFunc("ZTEST",2,3)
               ,new XLSFunc("LARGE",2)
               ,new XLSFunc("SMALL",2)
               ,new XLSFunc("QUARTILE",2)
               ,new XLSFunc("PERCENTILE",2)
               ,new XLSFunc("PERCENTRANK",2,3)
               ,new XLSFunc("MODE",1,30)
               ,new XLSFunc("TRIMMEAN",2)
               ,new XLSFunc("TINV",2)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("CONCATENATE",1,30)
               ,new XLSFunc("POWER",2)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("RADIANS",1)
               ,new XLSFunc("DEGREES",1)
               ,new XLSFunc("SUBTOTAL",2,30)
               ,new XLSFunc("SUMIF",2,3)
               ,new XLSFunc("COUNTIF",2)
               ,new XLSFunc("COUNTBLANK",1)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("ISPMT",4)
               ,new XLSFunc("DATEDIF",3)
               ,new XLSFunc("DATESTRING",1)
               ,new XLSFunc("NUMBERSTRING",2)
               ,new XLSFunc("ROMAN",1,2)
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("unsupported")
               ,new XLSFunc("GETPIVOTDATA",2,30)
               ,new XLSFunc("HYPERLINK",1,2)
               ,new XLSFunc("PHONETIC",1)
               ,new XLSFunc("AVERAGEA",1,30)
               ,new XLSFunc("MAXA",1,30)
               ,new XLSFunc("MINA",1,30)
               ,new XLSFunc("STDEVPA",1,30)
               ,new XLSFunc("VARPA",1,30)
               ,new XLSFunc("STDEVA",1,30)
               ,new XLSFunc("VARA",1,30)
               ,new XLSFunc("BAHTTEXT",1)
               ,new XLSFunc("THAIDAYOFWEEK",1)
               ,new XLSFunc("THAIDIGIT",1)
               ,new XLSFunc("THAIMONTHOFYEAR",1)
               ,new XLSFunc("THAINUMSOUND",1)
               ,new XLSFunc("THAINUMSTRING",1)
               ,new XLSFunc("THAISTRINGLENGTH",1)
               ,new XLSFunc("ISTHAIDIGIT",1)
               ,new XLSFunc("ROUNDBAHTDOWN",1)
               ,new XLSFunc("ROUNDBAHTUP",1)
               ,new XLSFunc("THAIYEAR",1)
               ,new XLSFunc("RTD")
               ,new XLSFunc("ISHYPERLINK",1)
           };
    }
}
