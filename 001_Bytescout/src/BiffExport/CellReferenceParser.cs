/*
 * Turns A1-style text into zero-based cell and range addresses. ParseRange splits the text on a
 * colon and passes each side to ParseCell. ParseCell walks the characters with FormulaConverter's
 * State values: letters first, then digits, and anything else throws XLSReferenceException. The
 * letters become a column through FormulaConverter.ColumnLetterToIndex, and the row number is
 * shifted from one-based to zero-based.
 */
using System;
using System.Text;
using Bytescout.XLS.BaseClasses;
using Bytescout.XLS;


namespace BiffExport
{
    /// <summary>
    /// Helper class for worksheet
    /// </summary>
    static class CellReferenceParser
    {
        /// <summary>
        /// Gets cell address
        /// </summary>
        public static CellAddress ParseCell(string RangeString)
        {
            // Upper-casing first lets lowercase input such as "b12" pass the A–Z check below.
            String StrURange = RangeString.ToUpper();
            StringBuilder RowNum = new StringBuilder();
            StringBuilder ColNum = new StringBuilder();

            FormulaTokens.FormulaConverter.State CurrentState = FormulaTokens.FormulaConverter.State.StartState;
            // StartState needs a letter ('A'–'Z', codes 65–90). GotLetter accepts more letters or
            // the first digit. WhiteRowNumber accepts only digits, so a letter after a digit, as
            // in "A1B", throws.
            for (int n = 0; n < StrURange.Length; n++)
            {
                switch (CurrentState)
                {
                    case FormulaTokens.FormulaConverter.State.StartState:
                        if ((StrURange[n] > 64) && (StrURange[n] < 91))
                        {
                            ColNum.Append((char)StrURange[n]);
                            CurrentState = FormulaTokens.FormulaConverter.State.GotLetter;
                        }
                        else
                        {
                            throw new XLSReferenceException();
                        }
                        break;
                    case FormulaTokens.FormulaConverter.State.GotLetter:
                        if ((StrURange[n] > 64) && (StrURange[n] < 91))
                        {
                            ColNum.Append((char)StrURange[n]);
                            CurrentState = FormulaTokens.FormulaConverter.State.GotLetter;
                        }
                        else if (Char.IsDigit(StrURange, n))
                        {
                            RowNum.Append((char)StrURange[n]);
                            CurrentState = FormulaTokens.FormulaConverter.State.WhiteRowNumber;
                        }
                        else
                        {
                            throw new XLSReferenceException();
                        }
                        break;
                    case FormulaTokens.FormulaConverter.State.WhiteRowNumber:
                        if (Char.IsDigit(StrURange, n))
                        {
                            RowNum.Append((char)StrURange[n]);
                        }
                        else
                        {
                            throw new XLSReferenceException();
                        }
                        break;
                }
            }
            // Catches input that ends early: an empty string, or letters alone such as "AB", never
            // reaches the digit state.
            if ((RowNum.Length < 1) || (ColNum.Length < 1))
            {
                throw new XLSReferenceException();
            }

            // Example: "B12" gives row text "12" and row index 11. A row number above 65535 makes
            // UInt16.Parse throw OverflowException, not XLSReferenceException.
            return new CellAddress((UInt16)(UInt16.Parse(RowNum.ToString()) - 1), FormulaTokens.FormulaConverter.ColumnLetterToIndex(ColNum.ToString()));
        }

        /// <summary>
        /// Get cell range
        /// </summary>
        public static CellRangeAddress ParseRange(string rngAbsolute)
        {
            int DoublePointIndex = rngAbsolute.IndexOf(':');
            // A colon at position 0 fails both this test and the -1 test below, so ":B2" reaches
            // the final throw.
            if (DoublePointIndex > 0)
            {
                String CellA = rngAbsolute.Substring(0, DoublePointIndex);
                String CellB = rngAbsolute.Substring(DoublePointIndex + 1);
                CellAddress Start, End;

                Start = ParseCell(CellA);
                End = ParseCell(CellB);
                // Corners are used in the order written, so "C3:A1" gives FirstRow 2 and LastRow 0
                // with no swapping. A second colon stays in CellB and makes ParseCell throw.
                return new CellRangeAddress(Start.Row, End.Row, Start.Column, End.Column);
            }
            else
                if (DoublePointIndex == -1)
                {
                    CellAddress Start;
                    // With no colon, the single cell becomes a range whose first and last values
                    // are equal; "A1" gives rows 0 to 0.
                    Start = ParseCell(rngAbsolute);
                    return new CellRangeAddress(Start.Row, Start.Row, Start.Column, Start.Column);
                }
            throw new XLSReferenceException();
        }

    }
}
