using System;
using System.Globalization;
using System.Text;
using Bytescout.XLS.BaseClasses;
using System.Drawing;
using Bytescout.XLS.Constants;
using BiffExport;
using FormulaTokens;



namespace Bytescout.XLS
{
	/// <summary>
	/// Represents an Excel cell. 
	/// </summary>	
	public class Cell
	{
		//Fields
		internal string stringValue;
		internal double numericValue;  
		internal string formattedText;  
		internal byte [] formulaBytes;
		internal byte formulaResultType;
		internal uint storedIndex;
		internal ushort numberFormatIndex;
        internal byte errorCode;
		internal Worksheet sheet;
		internal CellType cellType;
		internal BiffFont font;
		internal ExtendedFormat format;
		internal ushort defaultFlags = 0x000F;

		internal Cell(Worksheet workingSheet)
		{
			cellType = CellType.BLANK;
			sheet = workingSheet;
			font = workingSheet.workBook.fonts[0];
			format = workingSheet.workBook.formats[0];
		}

		internal Cell(string value, CellType type, Worksheet workingSheet):this(workingSheet)
		{	
			cellType = type;
			stringValue   = value;
		}

		/// <summary>
		/// Gets/sets cell value.
		/// </summary>
		/// 
		public object Value
		{   
			get{ return GetValue(); }
			set{ SetValue(value); }
		}
		
		internal void SetValue(object val)
		{
			if ( val == null ) { Clear(); return; }
			formattedText = "";
			formulaBytes = null;
            // 0xFF in errorCode marks "not an error". GetValue relies on it to tell a boolean
            // BOOLERR from an error BOOLERR, so every path that stores a value resets it first.
            errorCode = 0xFF;
			// A value whose text is empty becomes a blank cell rather than an empty label; this
			// test also guards the [0] index in the default branch below.
			if ( val.ToString() == "" )	
			{ 
				numericValue = double.NaN;
				stringValue = ""; 
				cellType = CellType.BLANK;
				return; 
			}
			// Dispatch is on the runtime type's short name, so only the exact primitive names
			// listed here are numeric; decimal, DateTime and any other type fall to the default
			// branch and are stored as text.
			switch( val.GetType().Name )
			{
				case "Byte":
				case "SByte":
				case "Int16":
				case "UInt16":
				case "Int32":
				case "UInt32":
					numericValue = Convert.ToDouble(val);
					stringValue = numericValue.ToString();
					cellType = CellType.NUMBER;
					break;
				case "Int64":
				case "UInt64":
					numericValue = Convert.ToDouble(val);
					stringValue = numericValue.ToString();
					cellType = CellType.NUMBER;
					break;
				case "Single":
				case "Double":
					numericValue = Convert.ToDouble(val);
					stringValue = numericValue.ToString();
					cellType = CellType.NUMBER;
					break;
				case "bool":
				case "Boolean":
					// Booleans are kept as 1 or 0 in numericValue; GetValue reads them back by
					// comparing with 1.
					numericValue = (bool)val ? 1 : 0;
					stringValue = val.ToString();
					cellType = CellType.BOOLERR;
					break;
                // Matches a value whose type is named FORMULAERROR; the code is kept in errorCode,
                // and its text form becomes the string value.
                case "FORMULAERROR":
                    errorCode = (byte)val;
                    numericValue = errorCode;
                    stringValue = FormulaErrors.ErrorCodes.ErrorCodeToText((byte)val);
					cellType = CellType.BOOLERR;
                    break;
				default: 
					// Text starting with '=' is tried as a formula. If compiling throws, the same
					// text is kept as a plain label, so a bad formula never fails the assignment.
					if(val.ToString()[0] == '='){
						try
						{ Formula = val.ToString(); }
						catch(Exception){
							stringValue = val.ToString();
							numericValue = double.NaN;
							cellType = CellType.LABEL;
						}
					}else{
						stringValue = val.ToString();
						numericValue = double.NaN;
						cellType = CellType.LABEL;
					}
					break;
			}
		}

        /// <summary>
        /// Maps the stored fields back to a .NET object by cell type. BOOLERR yields a bool unless
        /// errorCode holds an error, and blank or label cells never return null.
        /// </summary>
        internal object GetValue() 
        {
			switch( cellType )
			{
				case CellType.NUMBER: case CellType.RK: 
					return numericValue;
				case CellType.BOOLERR: 
					if ( errorCode == 0xFF )
						return numericValue == 1;
					else
						return (Constants.FORMULAERROR)errorCode;
                case CellType.FORMULA:
                    // For formula cells the cached result type chooses the result: 0 string, 1
                    // bool, 2 error, 3 null. Any other code, including the 5 set by the Formula
                    // setter, returns the number.
                    switch (formulaResultType)
                    {
                        case 0: return stringValue;
                        case 1: return numericValue == 1;
                        case 2: return (Constants.FORMULAERROR)errorCode;
                        case 3: return null;
                        default: return numericValue;
                    }
				case CellType.LABEL:
					if ( stringValue == null ) return "";
					return stringValue;
				default:
					if ( stringValue == null ) return "";
					return stringValue;
			}
		}
		
		/// <summary>
		/// Clears cell.
		/// </summary>
		public void Clear()
		{
			// Resets both value and formatting. Font and format go back to entry 0 of the workbook
			// tables, the same defaults the constructor uses.
			formattedText   = null;
			formulaBytes  = null;
            errorCode = 0xFF;
			numericValue = double.NaN;  
			stringValue = null;          
			cellType   = CellType.BLANK;	
			font = sheet.workBook.fonts[0];
			format = sheet.workBook.formats[0];
		}
		/// <summary>
		/// Gets/sets formatted as string LABEL value.
		/// </summary>
		public string ValueFormatted
		{
			get { return formattedText; }
			// Keeps the markup text in formattedText and the tag-stripped text as the value, and
			// turns the cell into a label with its formula dropped.
			set { formattedText = value; stringValue = HtmlRichTextConverter.StripTags(value); numericValue = double.NaN; formulaBytes = null; cellType = CellType.LABEL; }
		}
		/// <summary>
		/// Gets/sets formula string. Formula should begin with symbol '='
		/// </summary>
		public string Formula
		{
			get 
			{
                // The token stream is read from byte offset 2. A token id of 1 there is treated as
                // a reference to a shared formula held in arrayFormulaMap, keyed "row,col", and that
                // formula is shown in braces.
                ushort start = 2;
                // Reads formulaBytes without a null check, so this getter is only usable on cells
                // that hold compiled formula bytes.
                if (formulaBytes[start] == 1)
                {
                    ExpToken cra = (ExpToken)BiffToken.Create(formulaBytes, start);
                    uint row = cra.Row; uint col = cra.Col;
                    if (sheet.arrayFormulaMap.ContainsKey(row + "," + col)) 
                        return "{" + FormulaConverter.DecompileTokens(sheet.arrayFormulaMap[row + "," + col].Formula, this) + "}";
                    else 
                        return "Not found";
                }
                else
    				return FormulaConverter.DecompileTokens(formulaBytes, this); 
			}
			set{ 
				// Needs at least one character after '='. The cell becomes FORMULA only once
				// compiling succeeds, so a compile exception leaves the earlier type and bytes in
				// place.
				if ( value[0] == '=' && value.Length > 1 ) {
					formulaBytes = FormulaConverter.CompileFormula(value.Substring(1), this);
					cellType = CellType.FORMULA;
					// Result type 5 is outside the 0..3 codes handled in GetValue, so until a
					// result is stored the value is read as numericValue.
					formulaResultType = 5;
				}
                else
                    throw new Exception("Formula should begin with a symbol '='");
			}
		}
        /// <summary>
        /// Gets a recalculated value, based on cell formula
        /// </summary>
        public object Calc
        {
            get
            {
                // Evaluates the stored tokens every time it is read; nothing is cached.
                return FormulaConverter.EvaluateTokens(formulaBytes, this);
            }
        }
        /// <summary>
        /// Gets/sets cell type.
        /// </summary>
        public CellType Type
		{
			get { return cellType;     }
			set { cellType = value; }
		}
		/// <summary>
		/// Gets/sets used font  from appropriate EXCEL BIFF record.
		/// </summary>
		public Font Font
		{
			get{ return font.Font; }
			// Font and format objects are shared workbook entries. Each setter builds a changed
			// copy and passes it through the workbook table, which returns the entry the cell
			// should point at, so other cells using the old entry are not affected.
			set{ font = sheet.workBook.fonts.GetOrAdd(new BiffFont( value, font )); }
		}
		/// <summary>
		/// Gets/sets used font color from appropriate EXCEL BIFF record.
		/// </summary>
		public Color FontColor
		{
			get{ return font.FontColor; }
			set{ font = sheet.workBook.fonts.GetOrAdd(new BiffFont( font, value )); }
		}
		/// <summary>
		/// Gets/sets used font color index from appropriate EXCEL BIFF record.
		/// </summary>
		public ushort FontColorIndex
		{
			get{ return font.ColorIndex;}
			set{ font = sheet.workBook.fonts.GetOrAdd(new BiffFont( font, value )); }
		}
		/// <summary>
		/// Gets/sets font escapement.
		/// </summary>
		public FontEscapementType FontEscapement
		{ 
			get {return font.Escapement;} 
			set{ font = sheet.workBook.fonts.GetOrAdd(new BiffFont( font, value )); } 
		}

		/// <summary>
		/// Gets/sets font underline style
		/// </summary>
		public FontUnderlineStyle FontUnderline			
		{ 
			get{ return font.Underline; } 
			set{ font = sheet.workBook.fonts.GetOrAdd(new BiffFont( font, value )); } 
		}
		/// <summary>
		/// Gets/sets combined ExtendedFormat from appropriate EXCEL BIFF record.
		/// </summary>
		public ExtendedFormat Format
		{
			get{ return format;}
			// The given format is routed through the workbook table like every other format
			// change, so the cell stores the table's entry and not necessarily the passed object.
			set{ format = sheet.workBook.formats.Intern( value ); } 
		}
		/// <summary>
		/// Gets/sets "locked cell" flag.
		/// </summary>
		public bool Locked
		{ 
			get{ return format.LockedCell;} 
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( format, value, format.HiddenFormula )); }
		}
		/// <summary>
		/// Gets/sets "hidden formula" flag.
		/// </summary>
		public bool HiddenFormula
		{
			get{ return format.HiddenFormula;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( format, format.LockedCell, value )); }
		}
		/// <summary>
		/// Gets/sets type of horizontal alignment.
		/// </summary>
		public AlignmentHorizontal  AlignmentHorizontal
		{
			get{ return format.HorAlignment;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( format, value )); }
		}
		/// <summary>
		/// Gets/sets type of verical alignment.
		/// </summary>
		public AlignmentVertical  AlignmentVertical
		{
			get{ return format.VertAlignment;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( format, value )); }
		}

		/// <summary>
		/// Gets/sets 'Wrap' property
		/// </summary>		
		public bool  Wrap
		{
			get{ return format.TextWrap;}
			set{ format = sheet.workBook.formats.Intern(new ExtendedFormat( format, value, format.Shrink, format.Merge) ); }
		}
		/// <summary>
		/// Gets/sets shrink to cell size option.
		/// </summary>		
		public bool  ShrinkToFit
		{
			get{ return format.Shrink;}
			set{ format = sheet.workBook.formats.Intern(new ExtendedFormat( format, format.TextWrap, value, format.Merge) ); }
		}
		/// <summary>
		/// Gets/sets rotation in degrees.
		/// </summary>		
		public byte Rotation
		{
			get{ return format.Rotation;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( format, value , format.Indent) ); }
		}
		/// <summary>
		/// Gets/sets indent size.
		/// </summary>
		public byte Indent
		{
			get{ return format.Indent;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( format, format.Rotation, value) ); }
		}
		/// <summary>
		/// Gets/sets direction of reading text. <see cref="TextDirection"/><see cref="ReadingOrder"/>
		/// </summary>
		public ReadingOrder TextDirection
		{
			get{ return format.ReadingOrder;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( format, value )); }
		}
		/// <summary>
		/// Gets/sets left border line style.
		/// </summary>
		public LineStyle  LeftBorderStyle
		{
			get{ return format.LeftBorderStyle;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( 
				format, value, format.RightBorderStyle, format.TopBorderStyle, format.BottomBorderStyle) ); 
			}
		}

		/// <summary>
		/// Gets/sets right border line style.
		/// </summary>
		public LineStyle  RightBorderStyle
		{
			get{ return format.RightBorderStyle;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( 
				format, format.LeftBorderStyle, value, format.TopBorderStyle, format.BottomBorderStyle) ); 
			}
		}
		/// <summary>
		/// Gets/sets top border line style.
		/// </summary>
		public LineStyle  TopBorderStyle
		{
			get{ return format.TopBorderStyle;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( 
				format, format.LeftBorderStyle, format.RightBorderStyle, value, format.BottomBorderStyle) ); 
			}
		}
		/// <summary>
		/// Gets/sets bottom border line style.
		/// </summary>
		public LineStyle  BottomBorderStyle
		{
			get{ return format.BottomBorderStyle;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( 
				format, format.LeftBorderStyle, format.RightBorderStyle, format.TopBorderStyle, value) ); 
			}
		}
		/// <summary>
		/// Gets/sets diagonal border line style.
		/// </summary>
		public LineStyle  DiagonalBorderStyle
		{
			get{ return format.DiagonalBorderStyle;}
			// The diagonal setters rebuild from both direction flags plus style and color; each
			// one passes every current value so that only one part changes.
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( 
				format, format.IsDiagonalDownLine, format.IsDiagonalUpLine, value, format.DiagonalBorderColor) ); 
			}
		}
		/// <summary>
		/// Gets/sets left border line color.
		/// </summary>
		public Color  LeftBorderColor
		{
			get{ return format.LeftBorderColor;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( 
				format, value, format.RightBorderColor, format.TopBorderColor, format.BottomBorderColor) ); 
			}
		}
		/// <summary>
		/// Gets/sets right border line color.
		/// </summary>
		public Color RightBorderColor
		{
			get{ return format.RightBorderColor;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( 
				format, format.LeftBorderColor, value, format.TopBorderColor, format.BottomBorderColor) ); 
			}
		}
		/// <summary>
		/// Gets/sets top border line color.
		/// </summary>
		public Color  TopBorderColor
		{
			get{ return format.TopBorderColor;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( 
				format, format.LeftBorderColor, format.RightBorderColor, value, format.BottomBorderColor) ); 
			}
		}
		/// <summary>
		/// Gets/sets bottom border line color.
		/// </summary>
		public Color  BottomBorderColor
		{
			get{ return format.BottomBorderColor;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( 
				format, format.LeftBorderColor, format.RightBorderColor, format.TopBorderColor, value) ); 
			}
		}
		/// <summary>
		/// Gets/sets diagonal border line color.
		/// </summary>
		public Color  DiagonalBorderColor
		{
			get{ return format.DiagonalBorderColor;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( 
				format, format.IsDiagonalDownLine, format.IsDiagonalUpLine,format.DiagonalBorderStyle, value) ); }
		}
		/// <summary>
		/// Gets/sets flag of diagonal down line border
		/// </summary>
		public bool IsDiagonalDownLine
		{
			get{ return format.IsDiagonalDownLine;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( 
				format, value, format.IsDiagonalUpLine,format.DiagonalBorderStyle, format.DiagonalBorderColor) ); }
		}
		/// <summary>
		/// Gets/sets flag of  diagonal up line border
		/// </summary>
		public bool IsDiagonalUpLine
		{
			get{ return format.IsDiagonalUpLine;}
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( 
				format, format.IsDiagonalDownLine, value,format.DiagonalBorderStyle, format.DiagonalBorderColor) ); }
		}
		/// <summary>
		/// Gets/sets pattern fill style for the background of the XF. 
		/// </summary>
		public PatternStyle FillPattern
		{
			get{ return format.FillPattern; }
			set{  format = sheet.workBook.formats.Intern( new ExtendedFormat( format, value)); }
		}
		/// <summary>
		/// Gets/sets the background  color (used for solid fills).
		/// </summary>
		public Color FillPatternBackColor
		{
			get{ return format.PatternBackgroundColor; }
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( format, value, format.PatternForeColor)); }
		}
		/// <summary>
		/// Gets/sets the pattern foreground color.
		/// </summary>
		public Color FillPatternForeColor
		{
			get{ return format.PatternForeColor; }
			set{ format = sheet.workBook.formats.Intern( new ExtendedFormat( format, format.PatternBackgroundColor, value)); }
		}

		/// <summary>
		/// Gets whether the cell is merged with other
		/// </summary>
		public bool Merged
		{
			get
			{
				int i;
				// Locates the cell by identity in each row's cell list. The list index is used as
				// the column, so it must match the column number for the range test to be right.
				// This is a linear scan of every row and every merged range.
				for ( int iRow = sheet.FirstRow; iRow <= sheet.LastRow; iRow ++ )
				{
					i = sheet.Rows[iRow].cells.IndexOf( this );
					if ( i > -1 ) {
						for ( int iRange = 0; iRange < sheet.mergedRanges.Count; iRange ++ )
							if ( iRow >= sheet.mergedRanges[iRange].FirstRow && 
								iRow <= sheet.mergedRanges[iRange].LastRow && 
								i >= sheet.mergedRanges[iRange].FirstColumn && 
								i <= sheet.mergedRanges[iRange].LastColumn )
							{
								return true;
							}
					}
				}
				return false;
			}
			
		}

		/// <summary>
		/// Gets merged range if current cell is merged
		/// </summary>
		public Range MergedWith
		{
			get
			{
				int i;
				for ( int iRow = sheet.FirstRow; iRow <= sheet.LastRow; iRow ++ )
				{
					i = sheet.Rows[iRow].cells.IndexOf( this );
					if ( i > -1 ) {
						for ( int iRange = 0; iRange < sheet.mergedRanges.Count; iRange ++ )
							if ( iRow >= sheet.mergedRanges[iRange].FirstRow && 
								iRow <= sheet.mergedRanges[iRange].LastRow && 
								i >= sheet.mergedRanges[iRange].FirstColumn && 
								i <= sheet.mergedRanges[iRange].LastColumn )
							{
								// Returns the first merged range that contains the cell; any
								// overlapping ranges after it are not checked.
								return new Range( sheet.mergedRanges[iRange], sheet );
							}
					}
				}
				return null;
			}
			
		}
		/// <summary>
		/// Gets main cell of the merged range. Returns null if the 
		/// cell isn't merged
		/// </summary>
		public Cell MergedWithCell
		{
			get
			{
				int i;
				for ( int iRow = sheet.FirstRow; iRow <= sheet.LastRow; iRow ++ )
				{
					i = sheet.Rows[iRow].cells.IndexOf( this );
					if ( i > -1 ) {
						for ( int iRange = 0; iRange < sheet.mergedRanges.Count; iRange ++ )
							if ( iRow >= sheet.mergedRanges[iRange].FirstRow && 
								iRow <= sheet.mergedRanges[iRange].LastRow && 
								i >= sheet.mergedRanges[iRange].FirstColumn && 
								i <= sheet.mergedRanges[iRange].LastColumn )
							{
								// The main cell is the top-left cell of the containing merged
								// range.
								return sheet.Cell( sheet.mergedRanges[iRange].FirstRow, sheet.mergedRanges[iRange].FirstColumn ); 
							}
					}
				}
				return null;
			}
		}

		/// <summary>
		/// Gets/sets the format of the number in the cell.
		/// </summary>
		public string NumberFormat
		{
			get
			{
				return sheet.workBook.recordSet.GetFormat(format.NumberFormatIndex);
			}
			set
			{
				// Stores the index in the cell's own field as well as in the new format.
				// GetFormatType reads format.NumberFormatIndex, so it follows every format change.
				numberFormatIndex = sheet.workBook.recordSet.FindOrAddFormat(value);
				format = sheet.workBook.formats.Intern( new ExtendedFormat( 
					format, format.FontRecordIndex, numberFormatIndex ));
			}
		}
		
		/// <summary>
		/// Returns the type of the number format
		/// </summary>
		public FormatType GetFormatType
		{
			get
			{
				// Indices with a fixed meaning map straight to a category; other indices are
				// classified by scanning the custom format string.
				switch ( format.NumberFormatIndex )
				{
					case 0x00 : return FormatType.General;
					case 0x01 : case 0x02 : case 0x03 : case 0x04 : 
						return FormatType.Decimal;
					case 0x05 : case 0x06 : case 0x07 : case 0x08 : 
				    case 0x29 : case 0x2A : case 0x2B : case 0x2C :
						return FormatType.Currency;
					case 0x09 : case 0x0A :
						return FormatType.Percent;
					case 0x0B : case 0x30 : 
						return FormatType.Scientific;
					case 0x0C : case 0x0D :
						return FormatType.Fraction;
					case 0x0E : case 0x0F : case 0x10 : case 0x11 : 
					case 0x12 : case 0x13 : case 0x14 : case 0x15 : 
					case 0x16 : case 0x2D : case 0x2E : case 0x2F :
						return FormatType.DateTime;
					case 0x31 :
						return FormatType.Text;
					default:
						if ( sheet.workBook.recordSet.CustomFormats.ContainsKey( format.NumberFormatIndex ) )
						{
							string str = sheet.workBook.recordSet.CustomFormats[format.NumberFormatIndex];
							StringBuilder sbp = new StringBuilder();
							StringBuilder sb  = new StringBuilder();
							bool openQuote = false; 
							bool tail = false;
							// Text inside double quotes is set apart; a quoted run equal to the
							// current culture's currency symbol means Currency. Bracketed sections
							// are skipped, and a backslash skips the next character. The rest is
							// collected in sbp for the letter tests.
							for ( int i=0; i< str.Length; i++ )
							{   
								if ( str[i] == '\"' )
								{
									if ( openQuote )
									{
										if ( sb.ToString() == CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol ) 
											return FormatType.Currency;
										sb = new StringBuilder();
									}
									openQuote = !openQuote;
								}
								else
								{
									if ( !openQuote )
									{
										if ( str[i] == '[' )
											tail = true;
										else if ( str[i] == ']' )
											tail = false;
										else if ( !tail )
										{
											if ( str[i] == '\\' )
												i++;
											else
												sbp.Append(str[i]);
										}
									}
									else
										sb.Append( str[i] );
								}
							}
							str = sbp.ToString();
							// Date letters are tested first, so a custom format holding both 'd'
							// and '%' counts as DateTime. Currency is judged against the current
							// culture's symbol, so the result can depend on the machine's culture.
							if ( str.IndexOf('d') > -1 ||
								str.IndexOf('m') > -1 ||
								str.IndexOf('y') > -1 ||
								str.IndexOf('h') > -1 ||
								str.IndexOf('s') > -1 )
								return FormatType.DateTime;
							else if ( str.IndexOf('e') > -1 || str.IndexOf('E') > -1 )
								return FormatType.Scientific;
							else if ( str.IndexOf( CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol ) > -1 )
								return FormatType.Currency;
							else if ( str.IndexOf("?/") > -1 )
								return FormatType.Fraction;
							else if ( str.IndexOf('%') > -1 )
								return FormatType.Percent;
						}
						return FormatType.Unknown;
				}
			}
		}

		/// <summary>
		/// Gets/sets value as DateTime
		/// </summary>
		public DateTime ValueAsDateTime
		{
			get
			{
				// Only number cells convert to dates; formula results and all other types throw,
				// even when they hold a number.
				if ( cellType == CellType.NUMBER || cellType == CellType.RK )
				return DateTime.FromOADate(numericValue);
				else
					throw new XLSException( "Error of cell value conversion to DateTime type" );
			}
			set
			{
				// Stored as an OLE Automation date number, so the cell becomes a NUMBER; any date
				// look comes from the number format.
				Value = value.ToOADate();
			}
		}

		internal CellAddress GetAddress() 
		{
			Row row; 
			// Scans only each row's colMin..colMax range and compares by reference. Returns
			// (-1,-1) when the cell is not found on its sheet.
			for (int i = sheet.FirstRow; i <= sheet.LastRow; i++) {
				row = sheet.Rows[i];
				if (row.colMin > -1) {
					for (int j = row.colMin; j <= row.colMax; j++)
						if (this == sheet[i,j])
							return new CellAddress(i,j);
				}
			}
			return new CellAddress(-1,-1);
		}
	}
}
