/*
 * Translates formula error values between a stored byte code, a compact 0 to 6 index, their text
 * form such as "#DIV/0!", and the FORMULAERROR enum; each method is a standalone switch.
 */
using System;

using Bytescout.XLS;
using Bytescout.XLS.Constants;

namespace FormulaErrors
{
	//
	// this class contains help methods for workign with BIFF8 error values
	//
	internal static class ErrorCodes
	{
		/// <summary>
		/// Codes other than the seven listed, e.g. 0x01, give "!unknown!".
		/// </summary>
		public static string ErrorCodeToText (byte cell)
		{
			switch (cell) {
			case 0x00:
				return "#NULL!";
			case 0x07:
				return "#DIV/0!";
			case 0x0f:
				return "#VALUE!";
			case 0x17:
				return "#REF!";
			case 0x1d:
				return "#NAME?";
			case 0x24:
				return "#NUM!";
			case 0x2a:
				return "#N/A";
			default:
				return "!unknown!";
			}
		}

		/// <summary>
		/// Uses the same texts keyed by position, so index 1 and code 0x07 both yield "#DIV/0!".
		/// </summary>
		public static string ErrorIndexToText (byte Value)
		{
			switch (Value) {
			case 0x00:
				return "#NULL!";
			case 0x01:
				return "#DIV/0!";
			case 0x02:
				return "#VALUE!";
			case 0x03:
				return "#REF!";
			case 0x04:
				return "#NAME?";
			case 0x05:
				return "#NUM!";
			case 0x06:
				return "#N/A";
			default:
				return "!unknown!";
			}
		}

		/// <summary>
		/// Reverses ErrorCodeToText with exact, case-sensitive matching; unknown or null text
		/// returns 0xff instead of throwing.
		/// </summary>
		public static byte TextToErrorCode (string Value)
		{
			switch (Value) {
			case "#NULL!":
				return 0x00;
			case "#DIV/0!":
				return 0x07;
			case "#VALUE!":
				return 0x0f;
			case "#REF!":
				return 0x17;
			case "#NAME?":
				return 0x1d;
			case "#NUM!":
				return 0x24;
			case "#N/A":
				return 0x2a;
			default:
				return 0xff;
			}
		}

		/// <summary>
		/// Unlike TextToErrorCode, unmatched text throws XLSException.
		/// </summary>
		public static FORMULAERROR TextToFormulaError (string Value)
		{
			switch (Value) {
			case "#NULL!":
				return FORMULAERROR.NULL;
			case "#DIV/0!": 
				return FORMULAERROR.DIV0;
			case "#VALUE!": 
				return FORMULAERROR.VALUE;
			case "#REF!": 
				return FORMULAERROR.REF;
			case "#NAME?": 
				return FORMULAERROR.NAME;
			case "#NUM!": 
				return FORMULAERROR.NUM;
			case "#N/A": 
				return FORMULAERROR.NA;
			default:
				throw new XLSException (String.Format ("\" {0} \" is not an error value", Value));
			}
		}

		/// <summary>
		/// Same code TextToErrorCode returns for "#DIV/0!".
		/// </summary>
		public static byte DivZeroCode = 0x07;

		/// <summary>
		/// Number of error texts, the indexes ErrorIndexToText knows.
		/// </summary>
		public const byte Count = 7;
	}
}
