using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using Bytescout.XLS;
using Bytescout.XLS.BaseClasses;
using Bytescout.XLS.Constants;
using Bytescout.XLS.Formula;
namespace FormulaTokens
{
    /// <summary>
    /// Contains all methods required for processing cell formulas
    /// </summary>
    internal class FormulaConverter
    {
        /// <summary>
        /// Finds function in the function array
        /// </summary>
        /// <param name="FunctionName">function name</param>
        /// <returns>Index of function in the array or -1 if none</returns>
        static private int FindFunction(string FunctionName)
        {
            // Exact, case-sensitive comparison that returns the first match. CompileFormula
            // upper-cases the name before calling, so the lowercase "unsupported" placeholders can
            // never match. They still keep their slots, so later functions stay at their token
            // indexes.
            for (int i = 0; i < FunctionTable.Length; i++)
                if (FunctionName == FunctionTable[i].Name)
                    return i;
            return -1;
        }
        /// <summary>
        /// Returns column letter name
        /// </summary>
        /// <param name="number">Column number</param>
        /// <returns>Column letter name</returns>
        static public string ColumnName(uint number)
        {
            // Converts a zero-based column number to letters. digit2 is the last letter, and each
            // further letter comes from the higher digits with one subtracted, because a leading
            // 'A' counts as 1 here rather than 0. Letters are collected last-first in res and
            // reversed into resInv. Examples: 0 gives "A"; 27 gives digit1 1 and digit2 1, so 'B'
            // then 'A', reversed to "AB"; 52 gives "BA".
            uint digit1 = number / 26;
            uint digit2 = number % 26;
            
            StringBuilder res = new StringBuilder();
            StringBuilder resInv = new StringBuilder();
            
            char ch;
            // Runs once for each letter before the last one. For 702, digit1 goes 27, 1, 0 and
            // every step yields 'A', giving "AAA".
            for(; digit1 != 0; digit1/=26)
            {
                ch = (char)(65 + digit2);
                res.Append(ch);
                digit2 = (digit1 % 26) - 1;
            };
            ch = (char)(65 + digit2);
            res.Append(ch);

            for (int i = res.Length - 1; i >= 0; i--)
                resInv.Append(res[i]);

            return resInv.ToString();
        }
        /// <summary>
        /// Returns formula string representation
        /// </summary>
        /// <param name="data">formula data</param>
        /// <returns>formula string representation</returns>
        static public string DecompileTokens(byte[] data, Cell cell)
        {
            // The stack holds the formula text built so far, one entry per pending operand or
            // sub-expression. Each operator pops its operands' text and pushes the combined text
            // back.
            FormulaStack stk = new FormulaStack();
            
            BiffToken t;
            // Bytes 0-1 hold the token byte count, so tokens run from offset 2 up to End. Extra
            // data (array constants, memory-area data) starts right at End. AddDataPos moves
            // through that data in the same order as the tokens that own it, which matches
            // CompileFormula appending array data after the tokens.
            ushort Pos = 2;
            ushort End = (ushort)(BitConverter.ToUInt16(data, 0) + Pos);
            ushort AddDataPos = End;

            // prefix and postfix hold whitespace text from attribute tokens until the next
            // function or parenthesis uses it. They are then reset to empty, so each string
            // applies to one construct only.
            string prefix="", postfix="";
           
            while(Pos < End)
            {
			    // Create reads the token at Pos, and Pos advances by t.Size at the bottom of the
			    // loop. Every token, handled here or not, is therefore stepped over by its own
			    // size, and a wrong size would misplace every later token.
			    t = BiffToken.Create(data, Pos);
                switch(t.TokenType)
                {
                    case TokenTypes.ConstantOperand:
                    case TokenTypes.Operand:
                        switch(t.Code)
                        {
                            case BIFFTOKENCODE.tNameR:
                            case BIFFTOKENCODE.tNameA:
                            case BIFFTOKENCODE.tNameV:
                                // Defined-name tokens are shown by name, taken from the workbook's
                                // defined-name list at NameIndex.
                                string name = cell.sheet.workBook.definedNameRecords[(int)((DefinedNameToken)(object)t).NameIndex].Name;
                                stk.Push(name);
                                break;
                            case BIFFTOKENCODE.tArrayR:
                            case BIFFTOKENCODE.tArrayA:
                            case BIFFTOKENCODE.tArrayV:
                                ArrayToken ar = (ArrayToken)(object)t;
                                // The array token is told where its values begin in the extra
                                // data. AddDataPos then moves past them, so the next array or
                                // memory-area token finds its own part.
                                ar.AddDataPos = AddDataPos;
                                AddDataPos += ar.AddDataSize;
                                stk.Push(ar);
                                break;
                            case BIFFTOKENCODE.tMemAreaR:
                            case BIFFTOKENCODE.tMemAreaA:
                            case BIFFTOKENCODE.tMemAreaV:
                                // Memory-area tokens push nothing. They only advance AddDataPos
                                // past their extra data, so later array tokens still line up with
                                // their values.
                                ExtraDataToken ma = (ExtraDataToken)(object)t;
                                ma.AddDataPos = AddDataPos;
                                AddDataPos += ma.AddDataSize;
                                break;
                            case BIFFTOKENCODE.tNameXR:
                            case BIFFTOKENCODE.tNameXA:
                            case BIFFTOKENCODE.tNameXV:
                                StringBuilder tName = new StringBuilder();
                                // The REF index selects a SupBook entry, and that entry's type
                                // decides how the external name text is built.
                                Bytescout.XLS.Records2.SupBook externBook = cell.sheet.workBook.nameRecords[cell.sheet.workBook.externalSheetRecord.GetSupBookIndex(((ExternalNameToken)(object)t).REFIndex)];
                                if (externBook.SBType == Bytescout.XLS.Records2.SupBook.SupBookType.AddInFunctions)
                                {
                                    Bytescout.XLS.Records2.BiffRecord bookItem = externBook.GetExternalName(((ExternalNameToken)(object)t).NameIndex);
                                    if (bookItem != null && bookItem is Bytescout.XLS.Records2.ExternalName)
                                    {
                                        tName.Append(((Bytescout.XLS.Records2.ExternalName)bookItem).Name);
                                    }
                                }
                                else if (externBook.SBType == Bytescout.XLS.Records2.SupBook.SupBookType.ExtReferences)
                                {
                                    // Builds "url!" first. When the name has a sheet
                                    // (SheetNameIndex is 1-based, hence the -1), '[' goes to the
                                    // front, then ']' and the sheet name go just before the final
                                    // '!', giving "[url]Sheet!". The name is appended last, e.g.
                                    // "[url]Sheet!Name", or "url!Name" when there is no sheet.
                                    tName.Append(externBook.FileURL);
                                    tName.Append("!");
                                    Bytescout.XLS.Records2.BiffRecord bookItem = externBook.GetExternalName(((ExternalNameToken)(object)t).NameIndex);
                                    if (bookItem != null && bookItem is Bytescout.XLS.Records2.ExternalName)
                                    {
                                        int sheetNameIndex = ((Bytescout.XLS.Records2.ExternalName)bookItem).SheetNameIndex;
                                        if (sheetNameIndex > 0)
                                        {
                                            tName.Insert(0, "[");
                                            tName.Insert(tName.Length - 1, "]");
                                            tName.Insert(tName.Length - 1, externBook.GetSheetName(sheetNameIndex - 1));
                                        }
                                        tName.Append(((Bytescout.XLS.Records2.ExternalName)bookItem).Name);
                                    }
                                }
                                else
                                {
                                    if (externBook.SBType == Bytescout.XLS.Records2.SupBook.SupBookType.DDE_OLELinks)
                                    {
                                        // For this SupBook type the URL text comes first. When
                                        // that text holds a backslash, character code 3 in it
                                        // becomes "|'" and "'!" is appended. Otherwise code 3
                                        // becomes '|' and "!" is appended, so "x" + code 3 + "y"
                                        // turns into "x|y!".
                                        tName.Append(externBook.URL.Value);

                                        int slashIndex = tName.ToString().LastIndexOf('\\');
                                        if (slashIndex >= 0)
                                        {
                                            tName.Replace(((char)3).ToString(), "|'");
                                            tName.Append("'!");
                                        }
                                        else
                                        {
                                            tName.Replace((char)3, '|');
                                            tName.Append("!");
                                        }
                                    }
                                    // Reached for every SupBook type other than add-in functions
                                    // and external references, so the name is always wrapped in
                                    // single quotes here. The result is "x|y!'Name'" after a DDE
                                    // prefix, or just "'Name'" for other types.
                                    tName.Append("'");
                                    Bytescout.XLS.Records2.BiffRecord bookItem = externBook.GetExternalName(((ExternalNameToken)(object)t).NameIndex);
                                    if (bookItem != null && bookItem is Bytescout.XLS.Records2.ExternalName)
                                    {
                                        tName.Append(((Bytescout.XLS.Records2.ExternalName)bookItem).Name);
                                    }
                                    tName.Append("'");
                                }
                                stk.Push(tName);
                                break;

                            case BIFFTOKENCODE.tRef3dR:
                            case BIFFTOKENCODE.tRef3dA:
                            case BIFFTOKENCODE.tRef3dV:
                                StringBuilder r3d = new StringBuilder();
                                // 3D references and their error forms get the sheet prefix
                                // resolved from their REFIndex by the owning sheet, followed by
                                // the token's own text. The four cases differ only in the class
                                // cast used to read REFIndex.
                                r3d.Append(cell.sheet.GetSheetReferencePrefix(((Cell3DReference)(object)t).REFIndex));
                                r3d.Append(t.ToString());
                                stk.Push(r3d);
                                break;
                            case BIFFTOKENCODE.tArea3dR:
                            case BIFFTOKENCODE.tArea3dA:
                            case BIFFTOKENCODE.tArea3dV:
                                StringBuilder a3d = new StringBuilder();
                                a3d.Append(cell.sheet.GetSheetReferencePrefix(((Area3DReference)(object)t).REFIndex));
                                a3d.Append(t.ToString());
                                stk.Push(a3d);
                                break;
                            case BIFFTOKENCODE.tRefErr3dR:
                            case BIFFTOKENCODE.tRefErr3dA:
                            case BIFFTOKENCODE.tRefErr3dV:
                                StringBuilder errr3d = new StringBuilder();
                                errr3d.Append(cell.sheet.GetSheetReferencePrefix(((Ref3DErrorToken)(object)t).REFIndex));
                                errr3d.Append(t.ToString());
                                stk.Push(errr3d);
                                break;
                            case BIFFTOKENCODE.tAreaErr3dR:
                            case BIFFTOKENCODE.tAreaErr3dA:
                            case BIFFTOKENCODE.tAreaErr3dV:
                                StringBuilder aErr3d = new StringBuilder();
                                aErr3d.Append(cell.sheet.GetSheetReferencePrefix(((Area3DErrorToken)(object)t).REFIndex));
                                aErr3d.Append(t.ToString());
                                stk.Push(aErr3d);
                                break;
                            default:
                                // Other operands are pushed as token objects and become text only
                                // when a later operator or the final return calls ToString on
                                // them.
                                stk.Push(t);//push operand to stack
                                break;
                        }
                        break;
                    case TokenTypes.BinaryOperator:
                        StringBuilder cod = new StringBuilder();
                        // The operator is pushed and popped straight back, so the three pops yield
                        // the operator, then the right operand, then the left operand. With A1 and
                        // B1 on the stack and '+', cod goes "+", then "+B1", then "A1+B1".
                        stk.Push(t);
                        cod.Append(stk.Pop().ToString());
                        cod.Append(stk.Pop().ToString());
                        cod.Insert(0, stk.Pop().ToString());
                        stk.Push(cod);
                        break;
                    case TokenTypes.UnaryOperator:
                        cod = new StringBuilder();
                        // Percent is postfix: "%" passes through the stack and the operand is
                        // inserted before it, so A1 becomes "A1%". Other unary operators put their
                        // own text before the operand, as in "-A1".
                        if (t is PercentOperator)
                        {
                            stk.Push((object)"%");
                            cod.Append(stk.Pop().ToString());
                            cod.Insert(0, stk.Pop().ToString());
                        }
                        else
                        {
                            cod.Append(t.ToString() + stk.Pop().ToString());
                        }
                        stk.Push(cod);
                        break;
                        
                    case TokenTypes.FunctionOperator:
                        switch(t.Code)
                        {
                            case BIFFTOKENCODE.tFuncR:
                            case BIFFTOKENCODE.tFuncA:
                            case BIFFTOKENCODE.tFuncV:
                                cod = new StringBuilder();
                                // Fixed-argument function tokens carry no count, so MinPar from
                                // FunctionTable decides how many operands to pop. Each popped
                                // operand goes to the front, with a comma before all but the last
                                // one popped, which restores source order. With A1 and 2 on the
                                // stack and MinPar 2, cod becomes "2", then ",2", then "A1,2".
                                for (int i = 0; i < FunctionTable[((FixedFunctionToken)(object)t).FuncIndex].MinPar; i++)
                                {
                                    cod.Insert(0, stk.Pop().ToString());
                                    if (i < FunctionTable[((FixedFunctionToken)(object)t).FuncIndex].MinPar - 1) cod.Insert(0, ",");
                                }
                                cod.Insert(0, "(");
                                // prefix is inserted before the name is, so it ends up between the
                                // name and '('. postfix goes just before the closing ')'.
                                if(prefix!="")
                                {
                                    cod.Insert(0, prefix);
                                    prefix="";
                                }
                                cod.Insert(0, FunctionTable[((FixedFunctionToken)(object)t).FuncIndex].Name);
                                if(postfix!="")
                                {
                                  cod.Append(postfix);
                                  postfix="";
                                }
                                cod.Append(")");
                                stk.Push(cod);
                                break;
                            case BIFFTOKENCODE.tFuncVarR:
                            case BIFFTOKENCODE.tFuncVarA:
                            case BIFFTOKENCODE.tFuncVarV:
                                cod = new StringBuilder();
                                VariableFunctionToken fv = (VariableFunctionToken)(object)t;
                                // NArguments comes from the token. When FuncIndex is 0xFF the
                                // count includes one extra stack entry below the arguments. That
                                // entry is popped after them and becomes the function name in
                                // place of a FunctionTable entry.
                                int nArguments = fv.NArguments;
                                nArguments -= (fv.FuncIndex == 0xFF ? 1 : 0);
                                for (int i = 0; i < nArguments; i++)
                                {
                                    cod.Insert(0, stk.Pop().ToString());
                                    if (i < nArguments - 1) 
                                        cod.Insert(0, ",");
                                }
                                cod.Insert(0, "(");
                                if (prefix != "")
                                {
                                    cod.Insert(0, prefix);
                                    prefix = "";
                                }
                                
                                if (fv.FuncIndex == 0xFF)
                                    cod.Insert(0, stk.Pop().ToString());
                                else
                                    cod.Insert(0, FunctionTable[fv.FuncIndex].Name);
                                
                                if (postfix != "")
                                {
                                    cod.Append(postfix);
                                    postfix = "";
                                }
                                cod.Append(")");
                                stk.Push(cod);
                                break;
                            
                        }
                        break;
                    case TokenTypes.Special:
                        switch (t.Code)
                        {
                            case BIFFTOKENCODE.tParen:
                                // Wraps the top entry in parentheses, with any pending prefix
                                // before '(' and any pending postfix before ')'.
                                StringBuilder par = new StringBuilder();
                                if (prefix != "")
                                {
                                    par.Append(prefix);
                                    prefix = "";
                                }
                                par.Append("(");
                                par.Append(stk.Pop().ToString());
                                if (postfix != "")
                                {
                                    par.Append(postfix);
                                    postfix = "";
                                }
                                par.Append(")");
                                stk.Push(par);
                                break;
                            case BIFFTOKENCODE.tAttr:
                                // Attribute tokens carry flags in TypeFlag. Only the values
                                // handled below change the text; every other value leaves the
                                // stack untouched.
                                byte ft = ((AttributeToken)(object)t).TypeFlag;
                                switch (ft)
                                {
                                    case 0x10:
                                        // With flag 0x10 the single operand already on top is
                                        // wrapped as "SUM(...)".
                                        StringBuilder sum = new StringBuilder();
                                        sum.Append("SUM(");
                                        sum.Append(stk.Pop().ToString());
                                        sum.Append(")");
                                        stk.Push(sum);
                                        break;
                                    case 0x40:
                                    case 0x41:
                                        // Byte 3 is a repeat count and byte 2 picks the character:
                                        // even values give spaces, odd values give character code
                                        // 8. Byte 2 also picks the target: 0 or 1 goes to the
                                        // stack's PendingPrefix, 2 or 3 to prefix, 4 or 5 to
                                        // postfix, and any other value drops the string. With byte
                                        // 2 = 2 and byte 3 = 3, prefix becomes three spaces.
                                        byte n = ((AttributeToken)(object)t).ReadByte(3);
                                        char c = (((AttributeToken)(object)t).ReadByte(2) % 2 == 0 ? ' ' : (char)8);
                                        StringBuilder ss = new StringBuilder();
                                        for (int i = 0; i < n; i++)
                                            ss.Append(c);

                                        switch(((AttributeToken)(object)t).ReadByte( 2))
                                        {
                                            case 0:
                                            case 1:
                                                stk.PendingPrefix = ss.ToString();
                                                break;
                                            case 2:
                                            case 3:
                                                prefix = ss.ToString();
                                                break;
                                            case 4:
                                            case 5:
                                                postfix = ss.ToString();
                                                break;
                                        }
                                        break;
                                }
                            break;
                        }
                        break;
                 }
                Pos += t.Size;
            }
            // After the walk the top entry is the whole formula and gets a leading "=". An empty
            // token list yields "Not found" rather than an exception.
            if (stk.Count > 0)
                return "=" + stk.Pop().ToString();
            else
                return "Not found";
        }
        

        /// <summary>
        /// Executes formula and returns result
        /// </summary>
        /// <param name="data">formula data</param>
        /// <returns>result</returns>
        static public object EvaluateTokens(byte[] data, Cell cell)
        {
            Stack stk = new Stack();

            BiffToken t;
            ushort Pos = 2;
            ushort End = (ushort)(BitConverter.ToUInt16(data, 0) + Pos);
            ushort AddDataPos = End;

            while (Pos < End)
            {
                t = BiffToken.Create(data, Pos);

                switch (t.TokenType)
                {
                    case TokenTypes.ConstantOperand:
                        switch(t.Code)
                        {
                            case BIFFTOKENCODE.tArrayR:
                            case BIFFTOKENCODE.tArrayV:
                            case BIFFTOKENCODE.tArrayA:
                                ArrayToken ar = (ArrayToken)(object)t;
                                ar.AddDataPos = AddDataPos;
                                AddDataPos += ar.AddDataSize;
                                stk.Push(ar);
                                break;
                            default:
                                // Other constants are pushed as token objects rather than raw
                                // values; the final step unwraps an operand token through
                                // GetValue.
                                stk.Push((ConstantToken)(object)t);//push operand to stack
                                break;
                        }
                        break;
                    case TokenTypes.Operand:
                        switch( t.Code)
                        {
                            case BIFFTOKENCODE.tRefR:
							case BIFFTOKENCODE.tRefV:
							case BIFFTOKENCODE.tRefA:
                                // The reference is bound to the formula's sheet and the cell value
                                // is read into CachedValue right away, so the value is the one
                                // present when this token is reached.
                                CellReference rf = (CellReference)(object)t;
                                rf.Sheet = cell.sheet;
                                rf.CachedValue = cell.sheet[(int)rf.Row, (int)rf.Col].Value;
                                stk.Push(rf);
                                break;
                            case BIFFTOKENCODE.tAreaR:
                            case BIFFTOKENCODE.tAreaV:
                            case BIFFTOKENCODE.tAreaA:
                                // Areas are bound to the sheet but no cells are read here. If the
                                // area itself is the final result, the intersection step at the
                                // end reads one cell from it.
                                AreaReference a = (AreaReference)(object)t;
                                a.Sheet = cell.sheet;
                                stk.Push(a);
                                break;
                            case BIFFTOKENCODE.tRefErrR:
                            case BIFFTOKENCODE.tRefErrV:
                            case BIFFTOKENCODE.tRefErrA:
                                stk.Push((RefErrorToken)(object)t);
                                break;
                            // Any other operand code pushes nothing.
                            default:
                                break;
                                
						}
						break;
                    case TokenTypes.BinaryOperator:
                        // C# evaluates arguments left to right, so Evaluate receives the right
                        // operand first and the left operand second. For A1-B1, B1 is popped into
                        // the first argument.
                        stk.Push(((BinaryOperatorToken)(object)t).Evaluate(stk.Pop() , stk.Pop()));
                        break;
                    case TokenTypes.UnaryOperator:
                        stk.Push(((UnaryOperatorToken)(object)t).Evaluate(stk.Pop()));
                        break;
                    case TokenTypes.FunctionOperator:
                        switch (t.Code)
                        {
                            case BIFFTOKENCODE.tFuncR:
                            case BIFFTOKENCODE.tFuncA:
                            case BIFFTOKENCODE.tFuncV:
                                // The built-in function evaluators take the stack itself and pop
                                // their own arguments. Fixed-argument functions pass only the
                                // index; variable ones also pass the count stored in the token.
                                stk.Push(BuiltInFunctions.EvaluateFunction(((FixedFunctionToken)(object)t).FuncIndex, stk));
                                break;
                            case BIFFTOKENCODE.tFuncVarR:
                            case BIFFTOKENCODE.tFuncVarA:
                            case BIFFTOKENCODE.tFuncVarV:
                                VariableFunctionToken tfv = (VariableFunctionToken)(object)t;
                                stk.Push(BuiltInFunctions.EvaluateFunctionArgs(tfv.FuncIndex, (ushort)tfv.NArguments, stk));
                                break;
                        }
                        break;
                }
                Pos += t.Size;
            }

            // The last value left on the stack is the result. An array result yields its top-left
            // element.
            object o = stk.Pop();
            if (o is ArrayToken)
                return (((ArrayToken)o).GetValue() as object[,])[0, 0];
            else if(o is AreaReference)
            {
                AreaReference area = (AreaReference)o;
                CellAddress cellAddress = cell.GetAddress();

                // An area result is reduced to one cell using the formula cell's position. A
                // one-column area gives the cell in that column on the formula's row, if that row
                // lies inside the area: area rows 0-9 in column 1 and a formula on row 4 give
                // sheet[4, 1]. A one-row area does the same with the formula's column. Any other
                // shape or position gives FORMULAERROR.VALUE.
                if (area.LastCol - area.FirstCol == 0 && cellAddress.Row >= area.FirstRow && cellAddress.Row <= area.LastRow)
				{
                    return cell.sheet[cellAddress.Row,(int)area.FirstCol].Value;
				}

                if (area.LastRow - area.FirstRow == 0 && cellAddress.Column >= area.FirstCol && cellAddress.Column <= area.LastCol)
				{
                    return cell.sheet[(int)area.FirstRow, cellAddress.Column].Value;
				}
                
                return FORMULAERROR.VALUE;
            }
            else if (o is OperandToken)
                return ((OperandToken)o).GetValue();
            else
                return o;
        }
        static private bool FollowsOperand(string formula, int i)
        {
            // Skips spaces to the left of position i, then reports whether the nearest other
            // character is ')' or a non-delimiter. After "B1 " it is true; after "(" or at the
            // start of the formula it is false.
            int j = i - 1;
            while (j >= 0 && formula[j] == ' ')
                j--;
            return j >= 0 && (formula[j] == ')' || !IsDelimiter(formula[j]));
        }
        static private bool IsDelimiter(char c)
        {
            for (int i = 0; i < Delimiters.Length; i++)
                if (c == Delimiters[i])
                    return true;
            return false;
        }
        /// <summary>
        /// Transforms cell name to 4 bytes array containing row and colomn numbers
        /// </summary>
        /// <param name="cellNote">Cell name</param>
        /// <returns>4 bytes array containing row and colomn numbers</returns>
        static internal byte[] ParseCellRef(string cellNote)
        {
            // Result layout: bytes 0-1 hold the zero-based row, byte 2 the zero-based column, and
            // byte 3 flag bits that start at 0xC0. A '$' before the letters clears bit 6 and a '$'
            // before the digits clears bit 7. So "B3" gives row 2, column 1, flags 0xC0, and
            // "$B$3" gives the same with flags 0x00.
            byte[] ret = new byte[4];
            ret[3] = 0xC0;
            StringBuilder row= new StringBuilder();
            StringBuilder col = new StringBuilder();
            State st = State.StartState;

            // A small state machine: letters, then digits, each optionally preceded by '$'. A
            // digit first, a lowercase letter or any other character throws
            // FormulaReferenceException.
            for (int i = 0; i < cellNote.Length; i++)
            {
                switch (st)
                {
                    case State.StartState:
                        // Only uppercase ASCII letters (codes 65 to 90) are accepted as column
                        // letters.
                        if (cellNote[i] > 64 && cellNote[i] < 91)
                        {
                            col.Append(cellNote[i]);
                            st = State.GotLetter;
                        }
                        else if (cellNote[i] == '$')
                        {
                            st = State.GotAbsRef1;
                        }
                        else
                            throw new Bytescout.XLS.FormulaReferenceException();
                        break;
                    case State.GotLetter:
                        if (cellNote[i] > 64 && cellNote[i] < 91)
                        {
                            col.Append(cellNote[i]);
                            st = State.GotLetter;
                        }
                        else if (Char.IsDigit(cellNote, i))
                        {
                            row.Append(cellNote[i]);
                            st = State.WhiteRowNumber;
                        }
                        else if (cellNote[i] == '$')
                        {
                            st = State.GotAbsRef2;
                        }
                        else
                            throw new Bytescout.XLS.FormulaReferenceException();
                        break;
                    case State.GotAbsRef1:
                        if (cellNote[i] > 64 && cellNote[i] < 91)
                        {
                            ret[3] &= 0xBF;
                            col.Append(cellNote[i]);
                            st = State.GotLetter;
                        }
                        else if (Char.IsDigit(cellNote, i))
                        {
                            ret[3] &= 0x7F;
                            row.Append(cellNote[i]);
                            st = State.WhiteRowNumber;
                        }
                        else
                            throw new Bytescout.XLS.FormulaReferenceException();
                        break;
                    case State.GotAbsRef2:
                        if (Char.IsDigit(cellNote, i))
                        {
                            ret[3] &= 0x7F;
                            row.Append(cellNote[i]);
                            st = State.WhiteRowNumber;
                        }
                        else
                            throw new Bytescout.XLS.FormulaReferenceException();
                        break;
                    case State.WhiteRowNumber:
                        if (Char.IsDigit(cellNote, i))
                        {
                            row.Append(cellNote[i]);
                        }
                        else
                            throw new Bytescout.XLS.FormulaReferenceException();
                        break;
                }
            }

            // Row digits are 1-based in the text. Text with no digits, such as "B", leaves row
            // empty and ushort.Parse throws FormatException; digits above 65535 make the parse
            // overflow.
            ushort r = (ushort)(ushort.Parse(row.ToString()) - 1);
            BitConverter.GetBytes(r).CopyTo(ret, 0);
            ret[2] = ColumnLetterToIndex(col.ToString());

            return ret;
        }
        /// <summary>
        /// Transforms cell name to 8 bytes array containing rows and colomns numbers
        /// </summary>
        /// <param name="cellNote">Cell name</param>
        /// <returns>8 bytes array containing rows and colomns numbers</returns>
        static internal byte[] ParseAreaRef(string cellNote)
        {
            // Result layout: bytes 0-1 first row, 2-3 last row, 4 first column, 5 its flags, 6
            // last column, 7 its flags. Both flag bytes start at 0xC0 and are cleared by '$' as in
            // ParseCellRef: ret[5] before the ':' and ret[7] after it.
            byte[] ret =new byte[8];
            ret[5] = 0xC0;
            ret[7] = 0xC0;
            // second marks that the ':' has been passed. then records that the first half had no
            // row, so the range spans whole columns. firstFull records that the first half had no
            // column, so the range spans whole rows.
            bool second = false;
            bool firstFull = false, then = false;
            StringBuilder row=new StringBuilder();
            StringBuilder col=new StringBuilder();
            State st = State.StartState;

            for (int i = 0; i < cellNote.Length; i++)
            {
                // At ':' the first half is written out (row to bytes 0-1, column to byte 4) and
                // the buffers are reset. i then steps past the ':', so the switch below reads the
                // first character of the second half in this same pass.
                if (cellNote[i] == ':') // refers range
                {
                    if (row.Length > 0)
                    {
                        ushort r = (ushort)(ushort.Parse(row.ToString()) - 1);
                        BitConverter.GetBytes(r).CopyTo(ret, 0);
                    }
                    else
                        then = true; // full range is refered by name
                    if (col.Length > 0)
                        ret[4] = ColumnLetterToIndex(col.ToString());
                    else
                        firstFull = true;
                    second = true;
                    row.Remove(0,row.Length);
                    col.Remove(0, col.Length);
                    st = State.StartState;
                    i++;
                }
                // Unlike ParseCellRef, a digit is accepted in StartState, so row-only halves such
                // as "1:3" parse.
                switch (st)
                {
                    case State.StartState:
                        if (cellNote[i] > 64 && cellNote[i] < 91)
                        {
                            col.Append(cellNote[i]);
                            st = State.GotLetter;
                        }
                        else if (Char.IsDigit(cellNote, i))
                        {
                            row.Append(cellNote[i]);
                            st = State.WhiteRowNumber;
                        }
                        else if (cellNote[i] == '$')
                        {
                            st = State.GotAbsRef1;
                        }
                        else
                            throw new Bytescout.XLS.FormulaReferenceException();
                        break;
                    case State.GotLetter:
                        if (cellNote[i] > 64 && cellNote[i] < 91)
                        {
                            col.Append(cellNote[i]);
                            st = State.GotLetter;
                        }
                        else if (Char.IsDigit(cellNote, i))
                        {
                            row.Append(cellNote[i]);
                            st = State.WhiteRowNumber;
                        }
                        else if (cellNote[i] == '$')
                        {
                            st = State.GotAbsRef2;
                        }
                        else
                            throw new Bytescout.XLS.FormulaReferenceException();
                        break;
                    case State.GotAbsRef1:
                        if (cellNote[i] > 64 && cellNote[i] < 91)
                        {
                            if (second)
                                ret[7] &= 0xBF;
                            else
                                ret[5] &= 0xBF;
                            col.Append(cellNote[i]);
                            st = State.GotLetter;
                        }
                        else if (Char.IsDigit(cellNote, i))
                        {
                            if (second)
                                ret[7] &= 0x7F;
                            else
                                ret[5] &= 0x7F;
                            row.Append(cellNote[i]);
                            st = State.WhiteRowNumber;
                        }
                        else
                            throw new Bytescout.XLS.FormulaReferenceException();
                        break;
                    case State.GotAbsRef2:
                        if (Char.IsDigit(cellNote, i))
                        {
                            if (second)
                                ret[7] &= 0x7F;
                            else
                                ret[5] &= 0x7F;
                            row.Append(cellNote[i]);
                            st = State.WhiteRowNumber;
                        }
                        else
                            throw new Bytescout.XLS.FormulaReferenceException();
                        break;
                    case State.WhiteRowNumber:
                        if (Char.IsDigit(cellNote, i))
                        {
                            row.Append(cellNote[i]);
                        }
                        else
                            throw new Bytescout.XLS.FormulaReferenceException();
                        break;
                }
            }
            // The buffers now hold the second half. "A1:B2" gives rows 0-1 and columns 0-1. "A:B"
            // has no rows, so then is set, bytes 2-3 become 0xFFFF and bytes 0-1 stay 0. "1:3" has
            // no columns, so firstFull is set, byte 4 stays 0 and byte 6 becomes 0xFF. Mixing
            // kinds, as in "A:3" or "1:B", throws FormulaReferenceException.
            if (row.Length > 0)
            {
                if (then)
                {
                    throw new Bytescout.XLS.FormulaReferenceException();
                }
                ushort r = (ushort)(ushort.Parse(row.ToString()) - 1);
                BitConverter.GetBytes(r).CopyTo(ret, 2);
                if (firstFull)
                {
                    ret[6] = 0xff;
                }
            }
            if(col.Length > 0)
            {
                if (firstFull)
                {
                    throw new Bytescout.XLS.FormulaReferenceException();
                }
                ret[6] = ColumnLetterToIndex(col.ToString());
                if (then)
                    BitConverter.GetBytes((ushort)0xffff).CopyTo(ret, 2);                
            }
            return ret;
        }

        /// <summary>
        /// Finds the external book and REF structure indexes for the sheet range
        /// </summary>
        /// <param name="ixAllREF1">REF index of first sheet in workbook</param>
        /// <param name="ixAllREF2">REF index of second sheet in workbook</param>
        /// <param name="bookWorksheet">Workbook, owner of formula</param>
        /// <param name="extBookIndex">index of EXTBOOK structure for the range</param>
        /// <param name="xReferenceIndex">index of REF structure for range</param>
        private static void FindReferenceIndexes(
                               ushort ixAllREF1, 
                               ushort ixAllREF2, 
                               XLSWorkBook bookWorksheet, 
                               out int extBookIndex, 
                               out int xReferenceIndex
                              )
        {
            // Both outputs start at -1. Only the first SupBook of type IntReferences is examined:
            // extBookIndex becomes its index, and xReferenceIndex becomes the first REF entry that
            // points at it with exactly this first and last sheet. The method returns once that
            // SupBook is checked, so a later internal SupBook is never searched. Callers read
            // -1/-1 as no internal SupBook, and an index with -1 as a SupBook without the needed
            // REF.
            extBookIndex = -1;
            xReferenceIndex = -1;
			for (int i = 0; i < bookWorksheet.nameRecords.Count; i++)
            {
                if (bookWorksheet.nameRecords[i].SBType == Bytescout.XLS.Records2.SupBook.SupBookType.IntReferences)
                {
                    extBookIndex = i;
                    for (ushort j = 0; j < bookWorksheet.externalSheetRecord.NumberREF; j++)
                    {
                        if (bookWorksheet.externalSheetRecord.GetSupBookIndex(j) == i && bookWorksheet.externalSheetRecord.GetFirstSheetIndex(j) == ixAllREF1 && bookWorksheet.externalSheetRecord.GetLastSheetIndex(j) == ixAllREF2)
                        {
                            xReferenceIndex = j;
                            return;
                        }
                    }
                    return;
                }
            }

        }
        /// <summary>
        /// Creates formula reference token (3D area)
        /// </summary>
        /// <param name="bookSheetName">Sheet name</param>
        /// <param name="cellNote">Cell name</param>
        /// <param name="bookWorksheet">Owner book</param>
        /// <returns></returns>
        static internal BiffToken ParseSheetAreaRef(string bookSheetName, string cellNote, XLSWorkBook bookWorksheet)
        {
            // Sheet names containing '[' are rejected with XLSReferenceException before any
            // workbook state changes.
            if (bookSheetName.IndexOf('[') > -1)
                throw new XLSReferenceException(String.Format("{0} - not supported reference", bookSheetName));
            ushort ixAllREF1, ixAllREF2;
            // A sheet part such as "Sheet1:Sheet3" is split at the ':' into first and last sheet
            // indexes. A single name gives the same index twice.
            if (bookSheetName.IndexOf(':') > -1)
            {
                ixAllREF1 = (ushort)(bookWorksheet.Worksheets.IndexOf(bookSheetName.Substring(0, bookSheetName.IndexOf(':'))));
                ixAllREF2 = (ushort)(bookWorksheet.Worksheets.IndexOf(bookSheetName.Substring(bookSheetName.IndexOf(':') + 1)));
            }
            else
            {
                ixAllREF1 = (ushort)bookWorksheet.Worksheets.IndexOf(bookSheetName);
                ixAllREF2 = ixAllREF1;
            }
            int externIndex, refIndex;
            FindReferenceIndexes(ixAllREF1, ixAllREF2, bookWorksheet, out externIndex, out refIndex);
            byte[] data;
			// A single cell becomes a one-cell area, so "B2" is parsed as "B2:B2".
			if(cellNote.IndexOf(':')>-1)

                data = ParseAreaRef(cellNote);
            else
                data = ParseAreaRef(cellNote + ":" + cellNote);
            // A matching REF entry is reused as is. If only the internal SupBook exists, a REF
            // entry is appended, and since it goes at the end its index is NumberREF - 1.
            if (refIndex > -1)
            {
                return new Area3DReference((ushort)refIndex, data);
            }
            else if (externIndex > -1)
            {
                bookWorksheet.externalSheetRecord.AddReference((ushort)externIndex, ixAllREF1, ixAllREF2);
				
                return new Area3DReference((ushort)(bookWorksheet.externalSheetRecord.NumberREF - 1), data);
            }
            else
            {
                // With no internal SupBook, a SupBook built from the worksheet count is added and
                // the REF table is created if it is null. A REF pointing at the new SupBook (the
                // last one in the list) is then added. The last two outcomes change the workbook,
                // so compiling sheet references can grow these tables.
                bookWorksheet.nameRecords.Add(new Bytescout.XLS.Records2.SupBook((ushort)bookWorksheet.Worksheets.Count));
                if (bookWorksheet.externalSheetRecord == null)
                    bookWorksheet.externalSheetRecord = new Bytescout.XLS.Records2.ExternalRefTable();
                bookWorksheet.externalSheetRecord.AddReference((ushort)(bookWorksheet.nameRecords.Count - 1), ixAllREF1, ixAllREF2);
				
                return new Area3DReference((ushort)(bookWorksheet.externalSheetRecord.NumberREF - 1), data);
            }
        }
        /// <summary>
        /// Single-cell counterpart of ParseSheetAreaRef: the sheet part is looked up as one name
        /// without splitting at ':', the cell text goes through ParseCellRef, and the same three
        /// REF outcomes produce a Cell3DReference. TryParseOperand sends any sheet part containing
        /// ':' to the area version, so sheet ranges never arrive here.
        /// </summary>
        static internal BiffToken ParseSheetCellRef(string bookSheetName, string cellNote, XLSWorkBook bookWorksheet)
        {
            if (bookSheetName.IndexOf('[') > -1)
                throw new XLSReferenceException(String.Format("{0} - not supported reference", bookSheetName));
            ushort ixAllREF1 = (ushort)bookWorksheet.Worksheets.IndexOf(bookSheetName);
            int externIndex, refIndex;
            FindReferenceIndexes(ixAllREF1, ixAllREF1, bookWorksheet, out externIndex, out refIndex);
            byte[] data;
            data = ParseCellRef(cellNote);
            if (refIndex > -1)
            {
                return new Cell3DReference((ushort)refIndex, data);
            }
            else if (externIndex > -1)
            {
                bookWorksheet.externalSheetRecord.AddReference((ushort)externIndex, ixAllREF1, ixAllREF1);
                return new Cell3DReference((ushort)(bookWorksheet.externalSheetRecord.NumberREF - 1), data);
            }
            else
            {
                bookWorksheet.nameRecords.Add(new Bytescout.XLS.Records2.SupBook((ushort)bookWorksheet.Worksheets.Count));
                if (bookWorksheet.externalSheetRecord == null)
                    bookWorksheet.externalSheetRecord = new Bytescout.XLS.Records2.ExternalRefTable();
                bookWorksheet.externalSheetRecord.AddReference((ushort)(bookWorksheet.nameRecords.Count - 1), ixAllREF1, ixAllREF1);
                return new Cell3DReference((ushort)(bookWorksheet.externalSheetRecord.NumberREF - 1), data);
            }
        }
        /// <summary>
        /// Letters are read as base-26 digits with 'A' as 1, except the last letter where 'A' is 0,
        /// and the result is a byte. For example,
        /// "C" gives 2. Values above 255 wrap.
        /// </summary>
        static internal byte ColumnLetterToIndex(string column)
		{
			byte z = (byte)'A';
			byte count =0;
			
			for(int i = column.Length; i > 0 ;i--)
            {
                // Walks from the last letter to the first, weighting each by 26 raised to its
                // distance from the end; only the last letter omits the +1. Trace "AB": 'B' gives
                // 1, 'A' gives (0 + 1) * 26 = 26, total 27, which ColumnName(27) turns back into
                // "AB".
                count += (byte)(((byte)column[i - 1]-z + (i < column.Length ? 1 : 0)) * Math.Pow(26,(column.Length - i)));
            }
			return count;
		}
		static private double ParseDouble(string number)
        {
            // Parses with the current culture first and falls back to en-US number formatting only
            // when that throws. When both throw, the error surfaces as XLSFormulaException.
            try
            {
                return double.Parse(number);
            }
            catch (Exception)
            {
                try
                {
                    return double.Parse(number, new System.Globalization.CultureInfo("en-US").NumberFormat);
                }
                catch (Exception)
                {
                    throw new XLSFormulaException("Error parsing formula");
                }
            }
        }
		/// <summary>
        /// This is a main function for operands. It parses single operand token, such as cell name,
        /// function name, etc.
        /// </summary>
        /// <param name="token">single operand</param>
        /// <param name="cell">cell, for relative reference</param>
        /// <param name="ConstantArray">array data container for current cell </param>
        /// <param name="token_out">token, returned by function if operand parsed successfully</param>
        /// <returns></returns>
        static private bool TryParseOperand(string token, Cell cell, List<byte> ConstantArray, out BiffToken token_out)
        {
			// A '!' splits the sheet part from the cell part. A ':' on either side makes an area,
			// as in "Sheet1:Sheet2!A1" or "Sheet1!A1:B2"; otherwise it is a single-cell 3D
			// reference. Both paths may add SupBook and REF entries to the workbook.
			token_out = null;
            // ref or 3dref check
            if (token.IndexOf('!') > -1)
            {
                string bookSheetName = token.Substring(0, token.IndexOf('!'));
                string cellName = token.Substring(token.IndexOf('!') + 1);
                if (bookSheetName.IndexOf(':') > -1 || cellName.IndexOf(':') > -1)
                {
                    token_out = ParseSheetAreaRef(bookSheetName, cellName, cell.sheet.workBook);
                    return true;
                }
                else
                {
                    token_out = ParseSheetCellRef(bookSheetName, cellName, cell.sheet.workBook);
                    return true;
                }
            }
            // A ':' without a sheet part is an area on the formula's own sheet.
            if (token.IndexOf(':') > -1)
            {
				token_out = new AreaReference(ParseAreaRef(token));
                return true;
            }
            // TRUE and FALSE match in any letter case. Other words starting with F or T fall
            // through to the default branch, so "F5" becomes a cell reference.
            switch (token[0])
            {
                case 'F':
                case 'f':
                    if (token.ToUpper() == "FALSE")
                    {
                        token_out = new BoolToken(false);
                        return true;
                    }
                    goto default;
                case 'T':
                case 't':
                    if (token.ToUpper() == "TRUE")
                    {
                        token_out = new BoolToken(true);
                        return true;
                    }
                    goto default;
                default:
                    // A leading digit means a number. Int16.Parse accepts whole values up to 32767
                    // as IntToken; anything else, such as "40000" or "1.5", throws there and
                    // becomes a NumberToken through ParseDouble. Signs never arrive here because
                    // '+' and '-' are delimiters.
                    if (Char.IsDigit(token, 0))
                    {
                        try
                        {
                            token_out = new IntToken(Int16.Parse(token));
                            return true;
                        }
                        catch (Exception)
                        {
                            token_out = new NumberToken(ParseDouble(token));
                            return true;
                        }
                    }
                    else
                    {
                        // Anything else must be an uppercase A1-style reference. Lowercase text
                        // makes ParseCellRef throw, and letters with no digits, such as a bare
                        // "SUM", make ushort.Parse throw.
                        token_out = new CellReference(ParseCellRef(token));
                        return true;
                    }
            }
            return false;
        }
        enum OperandTypes
        {
            /// <summary>
            /// Categories returned by GetOperandType; opErrorType marks text that fits none of its
            /// checks.
            /// </summary>
            opConstString,
            opConstError,
            opConstBool,
            opConstInt,
            opConstNum,
            opConstArray,
            opRef,
            opArea,
            opFunc,
            opName,
            opErrorType
        }
        /// <summary>
        /// Workaround for determination of operand types
        /// </summary>
        /// <param name="token">token to parse</param>
        /// <param name="value">value object for constants</param>
        /// <returns>Operand type</returns>
        private static OperandTypes GetOperandType(string token, out object value)
        {
            // Classifies a token without building a BIFF token, returning any parsed constant
            // through value. '{' needs a closing '}' to be opConstArray, and TRUE or FALSE sets a
            // bool. A leading digit tries Int16, then the current culture, then en-US doubles, and
            // returns opConstNum or opErrorType without reaching the reference check.
            value = null;

            State st = State.StartState;
            switch (token[0])
            {
                case '{':
                    if (token[token.Length - 1] == '}')
                        return OperandTypes.opConstArray;
                    else
                        return OperandTypes.opErrorType;
                case 'F':
                case 'f':
                    if (token.ToUpper() == "FALSE")
                    {
                        value = false;
                        return OperandTypes.opConstBool;
                    }
                    break;
                case 'T':
                case 't':
                    if (token.ToUpper() == "TRUE")
                    {
                        value = true;
                        return OperandTypes.opConstBool;
                    }
                    break;
                default:
                    if (Char.IsDigit(token, 0))
                    {
                        try
                        {
                            value = Int16.Parse(token);
                            return OperandTypes.opConstInt;
                        }
                        catch (Exception)
                        {
                            try
                            {
                                value = double.Parse(token);
                            }
                            catch (Exception)
                            {
                                try
                                {
                                    value = double.Parse(token, new System.Globalization.CultureInfo("en-US").NumberFormat);
                                }
                                catch (Exception)
                                {
                                    return OperandTypes.opErrorType;
                                }
                            }
                            return OperandTypes.opConstNum;
                        }
                    }
                    break;
            }
            // Remaining tokens go through the same letter, '$' and digit state machine as
            // ParseCellRef, and any rejected character gives opErrorType. The final state is not
            // checked, so any token whose characters all pass returns opRef, e.g. "$B$3" and also
            // "AB".
            for (int i = 0; i < token.Length; i++)
            {
                switch (st)
                {
                    case State.StartState:
                        if (token[i] > 64 && token[i] < 91)
                        {
                            st = State.GotLetter;
                        }
                        else if (token[i] == '$')
                        {
                            st = State.GotAbsRef1;
                        }
                        else
                            return OperandTypes.opErrorType;
                        break;
                    case State.GotLetter:
                        if (token[i] > 64 && token[i] < 91)
                        {
                            st = State.GotLetter;
                        }
                        else if (Char.IsDigit(token, i))
                        {
                            st = State.WhiteRowNumber;
                        }
                        else if (token[i] == '$')
                        {
                            st = State.GotAbsRef2;
                        }
                        else
                            return OperandTypes.opErrorType;
                        break;
                    case State.GotAbsRef1:
                        if (token[i] > 64 && token[i] < 91)
                        {
                            st = State.GotLetter;
                        }
                        else if (Char.IsDigit(token, i))
                        {
                            st = State.WhiteRowNumber;
                        }
                        else
                            return OperandTypes.opErrorType;
                        break;
                    case State.GotAbsRef2:
                        if (Char.IsDigit(token, i))
                        {
                            st = State.WhiteRowNumber;
                        }
                        else
                            return OperandTypes.opErrorType;
                        break;
                    case State.WhiteRowNumber:
                        if (!Char.IsDigit(token, i))
                            return OperandTypes.opErrorType;
                        break;
                }
            }
            return OperandTypes.opRef;
        }
        static private byte[] ParseConstantArray(string formula)
        {
            // Builds array constant data that CompileFormula appends after the formula's tokens.
            // It is a 3-byte header (column count minus one as a byte, row count minus one as a
            // ushort) followed by one entry per element, row by row. Rows are separated by ':' and
            // elements by ';'.
            List<byte> constData=new List<byte>();
            ushort nRows;
            byte nCols = 0;
            string[] rows = formula.Split(':');
            for (int i = 0; i < rows.Length; i++)
            {
                string[] cols = rows[i].Split(';');
                // nCols is overwritten for each row, so the header uses the element count of the
                // last row.
                nCols = (byte)(cols.Length - 1);
                for (int j = 0; j < cols.Length; j++)
                {
                    // Each entry starts with a type byte. Quoted text gets 2 and the encoded
                    // string; TRUE or FALSE gets 4 and 1 or 0; '#' text gets 16 and the error
                    // code; anything else gets 1 and an 8-byte double. Boolean and error entries
                    // are padded with 7 zero bytes to the 9 bytes a number takes. An empty element
                    // throws IndexOutOfRangeException at cols[j][0].
                    switch (cols[j][0])
                    {
                        case '"':
                            if (cols[j][cols[j].Length - 1] == '"')
                            {
                                string tmp = cols[j].Substring(1, cols[j].Length - 2);
                                constData.Add(2);
                                constData.AddRange(Bytescout.XLS.Records2.CellValueEncoder.EncodeString(tmp));
                            }
                            else
                                throw new Bytescout.XLS.XLSFormulaException("Error parsing formula");
                            break;
                        case 'T':
                        case 't':
                            if (cols[j].ToUpper() == "TRUE")
                            {
                                constData.Add(4);
                                constData.Add((byte)1);
                                constData.AddRange(new byte[7]);
                            }
                            else
                                throw new Bytescout.XLS.XLSFormulaException("Error parsing formula");
                            break;
                        case 'F':
                        case 'f':
                            if (cols[j].ToUpper() == "FALSE")
                            {
                                constData.Add(4);
                                constData.Add((byte)0);
                                constData.AddRange(new byte[7]);
                            }
                            else
                                throw new Bytescout.XLS.XLSFormulaException("Error parsing formula");
                            break;
                        case '#':
                            // TextToErrorCode returns 0xff for text it does not know, and that
                            // value is rejected.
                            byte err = FormulaErrors.ErrorCodes.TextToErrorCode(cols[j]);
                            if (err != 0xff)
                            {
                                constData.Add(16);
                                constData.Add(err);
                                constData.AddRange(new byte[7]);
                            }
                            else
                                throw new Bytescout.XLS.XLSFormulaException("Error parsing formula");
                            break;
                        default:
                            double n = ParseDouble(cols[j]);
                            constData.Add(1);
                            constData.AddRange(BitConverter.GetBytes(n));//write number itself
                            break;
                    }
                }
            }

            // The header is added only after all elements are known. Inserting nRows first and
            // nCols in front of it leaves nCols first. For "1;2:3;4" the data is nCols 1, then
            // nRows 1 as two bytes, then four 9-byte numbers: 39 bytes in all.
            nRows  =(ushort)(rows.Length - 1);//write Array descriptor
            constData.InsertRange(0, BitConverter.GetBytes(nRows));
            constData.Insert(0, nCols);

            return constData.ToArray();
        }
        static public byte[] CompileFormula(string formula, Cell cell)
        {
            // Shunting-yard conversion. Operands go straight to rpn as BIFF token bytes, operators
            // wait on st according to precedence, and function tokens and '(' markers on st pair
            // each '(' with its ')'. fArgumentsCount holds one counter per open function call,
            // text gathers the current operand's characters, and array collects constant array
            // data to append after the tokens.
            Stack<PrecedenceToken> st = new Stack<PrecedenceToken>();
            List<byte> rpn = new List<byte>();
            List<byte> array = new List<byte>();
            Stack<byte> fArgumentsCount = new Stack<byte>();
            // fine is true right after a function's '(' until its first argument starts, so that
            // argument raises the counter once. Later arguments are counted at each ','.
            bool fine = false;
            StringBuilder text = new StringBuilder();  

            for (int i = 0; i < formula.Length; i++)
            {
                // A string, array or error literal right after a function's '(' counts as its
                // first argument.
                if (fine && (formula[i] == '\"' || formula[i] == '{' || formula[i] == '#') && fArgumentsCount.Count > 0)
                {
                    fArgumentsCount.Push((byte)(fArgumentsCount.Pop() + 1));
                    fine = false;
                }
                switch (formula[i])
                {
                    case '\"':
                        // String literals go straight to rpn. A quote in the middle of an operand,
                        // a quote as the last character, or no closing quote throws. i ends one
                        // past the closing quote, so the checks below handle the next character in
                        // this same pass.
                        if (text.Length > 0 || i + 1 >= formula.Length)
                            throw new XLSFormulaException("Error parsing formula");
                        i++;
                        while (formula[i] != '\"')
                        {
                            text.Append(formula[i]);
                            i++;
                            if (i >= formula.Length)
                                throw new XLSFormulaException("Error parsing formula");
                        }
                        i++;
                        rpn.AddRange(new StringToken(text.ToString()).ToByteList());
                        text.Remove(0, text.Length);
                        break;
                    case '{':
                        if (text.Length > 0 || i + 1 >= formula.Length)
                            throw new XLSFormulaException("Error parsing formula");
                        // The text between braces is encoded by ParseConstantArray into array, and
                        // rpn gets only an ArrayToken whose values readers find after the tokens.
                        // The first '}' ends the literal.
                        i++;
                        while (formula[i] != '}')
                        {
                            text.Append(formula[i]);
                            i++;
                            if (i >= formula.Length)
                                throw new XLSFormulaException("Error parsing formula");
                        }
                        i++;
                        array.AddRange(ParseConstantArray(text.ToString()));
                        rpn.AddRange(new ArrayToken().ToByteList());
                        text.Remove(0, text.Length);
                        break;
                    case '#':
                        if (text.Length > 0 || i + 1 >= formula.Length)
                            throw new XLSFormulaException("Error parsing formula");
                        // Each known error text is compared at position i. The first match emits
                        // an ErrorToken and moves i past it; reaching the last code with no match
                        // throws.
                        for (byte k = 0; k < FormulaErrors.ErrorCodes.Count; k++)
                        {
                            string err = FormulaErrors.ErrorCodes.ErrorIndexToText(k);
                            if (i + err.Length <= formula.Length)
                            {
                                string tmp = formula.Substring(i, err.Length);
                                if (tmp == err)
                                {
                                    rpn.AddRange(new ErrorToken(FormulaErrors.ErrorCodes.TextToErrorCode(err)).ToByteList());
                                    i += err.Length;
                                    break;
                                }
                            }
                            if (k == FormulaErrors.ErrorCodes.Count - 1)
                                throw new XLSFormulaException("Error parsing formula");

                        }
                        break;
                    default:
                        break;
                }
                // A delimiter ends the pending operand and may produce an operator token. ',', ' '
                // and ';' produce none and only flush text.
                if (i < formula.Length && IsDelimiter(formula[i]))
                {//delimiter
                    PrecedenceToken token =null;
                    switch (formula[i])
                    {
                        case '+':
                            // '+' and '-' are binary only if an operand was just read or the
                            // previous non-space character is ')' or ends an operand. Otherwise
                            // they are unary, so "-A1" is negation while "B1-A1" is subtraction.
                            if (text.Length > 0 || FollowsOperand(formula, i))
                                token = new AddToken();
                            else
                                token = new UnaryPlusOperator();
                            break;
                        case '-':
                            if (text.Length > 0 || FollowsOperand(formula, i))
                                token = new SubtractToken();
                            else
                                token = new NegateOperator();
                            break;
                        case '*':
                            token = new MultiplyOperator();
                            break;
                        case '/':
                            token = new DivideOperator();
                            break;
                        case '^':
                            token = new PowerOperator();
                            break;
                        case '&':
                            token = new ConcatOperator();
                            break;
                        case '=':
                            token = new EqualOperator();
                            break;
                        case '<':
                            // Two-character operators look one character ahead and consume it. A
                            // '<' or '>' as the last character makes formula[i + 1] throw
                            // IndexOutOfRangeException.
                            switch (formula[i + 1])
                            {
                                case '=':
                                    token = new LessOrEqualOperator();
                                    i++;
                                    break;
                                case '>':
                                    token = new NotEqualOperator();
                                    i++;
                                    break;
                                default:
                                    token = new LessThanOperator();
                                    break;
                            }
                            break;
                        case '>':
                            if (formula[i + 1] == '=')
                            {
                                token = new GreaterOrEqualOperator();
                                i++;
                            }
                            else
                                token = new GreaterThanOperator();
                            break;
                        case '%':
                            token = new PercentOperator();
                            break;
                        case '(':
                            token = new StartMarkerToken();
                            break;
                        case ')':
                            token = new EndMarkerToken();
                            break;
                        case ',':
                            break;
                        default:
                            break;

                    }
                    // The pending text is flushed before the operator is placed, so operands reach
                    // rpn ahead of the operators that follow them.
                    if (text.Length > 0)
                    {
                        // Text directly before '(' is treated as a function name. A name not in
                        // FunctionTable throws.
                        if (token != null && token.Code == BIFFTOKENCODE.tOpenParen)
                        {
                            // Names are upper-cased for the lookup, so "sum(" works like "SUM(".
                            // Only entries whose MinPar and MaxPar are both 0 or both 1 become
                            // FixedFunctionToken; every other entry becomes a
                            // VariableFunctionToken whose count is set at ')'. The '(' marker is
                            // still pushed below, on top of the function token.
                            int index = FindFunction(text.ToString().ToUpperInvariant());
                            if (index < 0)
                                throw new XLSFormulaException("Error parsing formula");
                            if (index > -1)
                            {
                                if (FunctionTable[index].MaxPar == 1 && FunctionTable[index].MinPar == 1 || FunctionTable[index].MaxPar == 0 && FunctionTable[index].MinPar == 0)
                                    st.Push(new FixedFunctionToken((ushort)index));
                                else
                                    st.Push(new VariableFunctionToken((ushort)index));
                                // Each call opens its own counter, so nested calls count
                                // separately. In "SUM(ABS(A1),B1)", ABS's counter sits above SUM's
                                // and is popped at ABS's ')'; SUM's ends at 2.
                                fArgumentsCount.Push(0);
                                fine = true;

                            }
                        }
                        else
                        {
                            BiffToken t;
                            if (TryParseOperand(text.ToString(), cell, array, out t))
                                rpn.AddRange(t.ToByteList());
                            else
                                throw new Bytescout.XLS.XLSFormulaException("Error parsing operand");
                        }
                        text.Remove(0, text.Length);
                    }
                    // A ',' pops operators down to the innermost '(' so the finished argument is
                    // complete in rpn, then adds one to the innermost function's counter. A ','
                    // outside any parenthesis ends in an exception.
                    if (formula[i] == ',')
                    {
                        while (st.Peek().Code != BIFFTOKENCODE.tOpenParen)
                            rpn.AddRange(st.Pop().ToByteList());
                        if (fArgumentsCount.Count > 0)
                        {
                            byte tmp = fArgumentsCount.Pop();
                            tmp++;
                            fArgumentsCount.Push(tmp);
                        }
                        else
                            throw new XLSFormulaException("Error parsing formula");
                    }
                    else if (token != null)
                    {
                        if (token.Code == BIFFTOKENCODE.tOpenParen)
                        {
                            st.Push(token);
                        }
                        else if (token.Code == BIFFTOKENCODE.tCloseParen)
                        {
                            // ')' pops operators down to the matching '(' marker and discards it.
                            // If a function token is then on top, it is emitted after its
                            // arguments. A fixed one is allowed only with a count of 0 or 1; a
                            // variable one gets NArguments from its counter, so "SUM(A1,B1)"
                            // counts 1 at 'A', 2 at ',', and emits SUM with 2.
                            while (st.Peek().Code != BIFFTOKENCODE.tOpenParen)//cut till false bracket
                             rpn.AddRange(st.Pop().ToByteList());
                            st.Pop();//delete false bracket
                            if (st.Count > 0 && st.Peek() is FunctionBaseToken)//if now token is function's close bracket...
                            {
                                if (st.Peek() is FixedFunctionToken)
                                {
                                    if (fArgumentsCount.Peek() < 2)
                                    {
                                        rpn.AddRange(st.Pop().ToByteList());
                                        fArgumentsCount.Pop();
                                        fine = false;
                                    }
                                    else
                                        throw new XLSFormulaException("Formula parsing error (too muchr arguments for function)");
                                }
                                else
                                {
                                    VariableFunctionToken fv = st.Pop() as VariableFunctionToken;
                                    fv.NArguments = fArgumentsCount.Pop();
                                    rpn.AddRange(fv.ToByteList());
                                }
                            }
                            else
                            {
                                // A ')' that closes a plain parenthesis outputs a
                                // ParenthesisToken, and the continue skips the rest of this
                                // pass.
                                rpn.AddRange(new ParenthesisToken().ToByteList());
                                continue;//continue, not to push ')' token
                            }
                        }
                        else
                        {
                            // Pops waiting operators that must run first: binary ones of equal or
                            // higher precedence and unary ones of strictly higher precedence. The
                            // new operator is pushed after that. Equal binary operators therefore
                            // group left to right, so "A1-B1-C1" becomes A1 B1 - C1 -.
                            while (st.Count > 0 && ((st.Peek() is BinaryOperatorToken) && (token.Precedence <= st.Peek().Precedence) ||
                                   (st.Peek() is UnaryOperatorToken) && (token.Precedence < st.Peek().Precedence)) &&
                                   (token.Code != BIFFTOKENCODE.tOpenParen))
                                rpn.AddRange(st.Pop().ToByteList());
                            st.Push(token);
                        }
                    }
                }
                else if (i < formula.Length)
                {
                    // Non-delimiter characters, including ':', '!', '$' and '.', extend the
                    // pending operand, so "Sheet1!A1:B2" and "1.5" reach TryParseOperand whole.
                    // The first such character after a function's '(' counts as that function's
                    // first argument.
                    text.Append(formula[i]);
                    if (fine)
                        if (fArgumentsCount.Count > 0)
                        {
                            byte tmp = fArgumentsCount.Pop();
                            tmp++;
                            fArgumentsCount.Push(tmp);
                            fine = false;
                        }
                }
            }
            // The last operand has no delimiter after it, so it is flushed here. Every waiting
            // operator is then emitted from the top of st.
            if (text.Length > 0)
            {
                BiffToken t;
                if (TryParseOperand(text.ToString(), cell, array, out t))
                    rpn.AddRange(t.ToByteList());
                else
                    throw new Bytescout.XLS.XLSFormulaException("Error parsing operand");
            }

            while (st.Count > 0)
                rpn.AddRange(st.Pop().ToByteList());


            byte[] val = new byte[2];
            BitConverter.GetBytes((ushort)rpn.Count).CopyTo(val, 0);
            rpn.InsertRange(0, val);

            rpn.AddRange(array);

            return rpn.ToArray();
        }

        /// <summary>
        /// Recalculates formula, changing row and col numbers
        /// </summary>
        /// <param name="data">formula data</param>
        /// <param name="row">row relation</param>
        /// <param name="col">column relation</param>
        /// <returns>calculated formula</returns>
		static public byte[] OffsetRelativeRefs(byte[] data, uint row, uint col)
        {
            // Tokens are created over destData, the clone, and the opcode bytes below are written
            // into that clone, so these writes leave the caller's array unchanged.
            byte[] destData = (byte[])data.Clone();
            BiffToken t;
            ushort End = (ushort)(BitConverter.ToUInt16(data, 0) + 2);
            ushort Pos = 2;

            while (Pos < End)
            {
                // Uses the same length-prefixed walk as the other readers. Tokens other than
                // shared cell and area references are stepped over by their size.
                t = BiffToken.Create(destData, Pos);
                switch (t.Code)
                {

                    case BIFFTOKENCODE.tRefNR:
                    case BIFFTOKENCODE.tRefNV:
                    case BIFFTOKENCODE.tRefNA:
                        SharedCellReference fr = (SharedCellReference)t;
                        // The row and column offsets are added to the stored values: Row 1, Col 0
                        // with row 4 and col 2 become Row 5, Col 2. The opcode byte at Pos then
                        // switches to the plain tRef code of the same R, V or A variant.
                        fr.Row += row;
                        fr.Col += col;
                        switch (t.Code)
                        {
                            case BIFFTOKENCODE.tRefNR:
                                destData[Pos] = (byte)BIFFTOKENCODE.tRefR;
                                break;
                            case BIFFTOKENCODE.tRefNV:
                                destData[Pos] = (byte)BIFFTOKENCODE.tRefV;
                                break;
                            case BIFFTOKENCODE.tRefNA:
                                destData[Pos] = (byte)BIFFTOKENCODE.tRefA;
                                break;
                            default:
                                break;
                        }
                        break;
                    case BIFFTOKENCODE.tAreaNR:
					case BIFFTOKENCODE.tAreaNV:
					case BIFFTOKENCODE.tAreaNA:
                        SharedAreaReference fra = (SharedAreaReference)t;
                        // All four bounds move by the same offsets, which keeps the area's size.
                        // The opcode becomes the matching plain tArea code.
                        fra.FirstRow += row;
                        fra.FirstCol += col;
                        fra.LastRow += row;
                        fra.LastCol += col;
                        switch (t.Code)
                        {
                            case BIFFTOKENCODE.tAreaNR:
                                destData[Pos] = (byte)BIFFTOKENCODE.tAreaR;
                                break;
                            case BIFFTOKENCODE.tAreaNV:
                                destData[Pos] = (byte)BIFFTOKENCODE.tAreaV;
                                break;
                            case BIFFTOKENCODE.tAreaNA:
                                destData[Pos] = (byte)BIFFTOKENCODE.tAreaA;
                                break;
                            default:
                                break;
                        }
                        break;
                 }
                Pos += t.Size;
            }

            return destData;
        }

        internal static XLSFunc[] FunctionTable = new XLSFunc[]
        {
            new XLSFunc("COUNT", 0, 30), new XLSFunc("IF", 2, 3), new XLSFunc("ISNA", 1), new XLSFunc("ISERROR", 1),
            new XLSFunc("SUM", 1, 30), new XLSFunc("AVERAGE", 1, 30), new XLSFunc("MIN", 1, 30), new XLSFunc("MAX", 1, 30),
            new XLSFunc("ROW", 0, 1), new XLSFunc("COLUMN", 0, 1), new XLSFunc("NA"), new XLSFunc("NPV", 2, 30),
            new XLSFunc("STDEV", 1, 30), new XLSFunc("DOLLAR", 1, 2), new XLSFunc("FIXED", 1, 3), new XLSFunc("SIN", 1),
            new XLSFunc("COS", 1), new XLSFunc("TAN", 1), new XLSFunc("ARCTAN", 1), new XLSFunc("PI"),
            new XLSFunc("SQRT", 1), new XLSFunc("EXP", 1), new XLSFunc("LN", 1), new XLSFunc("LOG10", 1),
            new XLSFunc("ABS", 1), new XLSFunc("INT", 1), new XLSFunc("SIGN", 1), new XLSFunc("ROUND", 2),
            new XLSFunc("LOOKUP", 2, 3), new XLSFunc("INDEX", 2, 4), new XLSFunc("REPT", 2), new XLSFunc("MID", 3),
            new XLSFunc("LEN", 1), new XLSFunc("VALUE", 1), new XLSFunc("TRUE"), new XLSFunc("FALSE"),
            new XLSFunc("AND", 1, 30), new XLSFunc("OR", 1, 30), new XLSFunc("NOT", 1), new XLSFunc("MOD", 2),
            new XLSFunc("DCOUNT", 2, 3), new XLSFunc("DSUM", 3, 3), new XLSFunc("DAVERAGE", 3, 3), new XLSFunc("DMIN", 3, 3),
            new XLSFunc("DMAX", 3, 3), new XLSFunc("DSTDEV", 3, 3), new XLSFunc("VAR", 1, 30), new XLSFunc("DVAR", 3, 3),
            new XLSFunc("TEXT", 2), new XLSFunc("LINES", 1, 4), new XLSFunc("TREND", 1, 4), new XLSFunc("LOGEST", 1, 4),
            new XLSFunc("GROWTH", 1, 4),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("PV", 3, 5), new XLSFunc("FV", 3, 5), new XLSFunc("NPER", 3, 5), new XLSFunc("PMT", 3, 5),
            new XLSFunc("RATE", 3, 6), new XLSFunc("MIRR", 3, 3), new XLSFunc("IRR", 1, 2), new XLSFunc("RAND"),
            new XLSFunc("MATCH", 3, 3), new XLSFunc("DATE", 3, 3), new XLSFunc("TIME", 3, 3), new XLSFunc("DAY", 1),
            new XLSFunc("MONTH", 1), new XLSFunc("YEAR", 1), new XLSFunc("WEEKDAY", 1, 2), new XLSFunc("HOUR", 1),
            new XLSFunc("MINUTE", 1), new XLSFunc("SECOND", 1), new XLSFunc("NOW"), new XLSFunc("AREAS", 1),
            new XLSFunc("ROWS", 1), new XLSFunc("COLUMNS", 1), new XLSFunc("OFFSET", 3, 5),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("SEARCH", 2, 3), new XLSFunc("TRANSPOSE", 1),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("TYPE", 1),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("ATAN2", 2), new XLSFunc("ASIN", 1), new XLSFunc("ACOS", 1), new XLSFunc("CHOOSE", 2, 30),
            new XLSFunc("HLOOKUP", 3, 4), new XLSFunc("VLOOKUP", 3, 4),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("ISREF", 1),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("LOG", 1, 2),
            new XLSFunc("unsupported"),
            new XLSFunc("CHAR", 1), new XLSFunc("LOWER", 1), new XLSFunc("UPPER", 1), new XLSFunc("PROPER", 1),
            new XLSFunc("LEFT", 1, 2), new XLSFunc("RIGHT", 1, 2), new XLSFunc("EXACT", 2), new XLSFunc("TRIM", 1),
            new XLSFunc("REPLACE", 4), new XLSFunc("SUBSTITUTE", 3, 4), new XLSFunc("CODE", 1),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("FIND", 2, 3), new XLSFunc("CELL", 1, 2), new XLSFunc("ISERR", 1), new XLSFunc("ISTEXT", 1),
            new XLSFunc("ISNUMBER", 1), new XLSFunc("ISBLANK", 1), new XLSFunc("T", 1), new XLSFunc("N", 1),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("DATEVALUE", 1), new XLSFunc("TIMEVALUE", 1), new XLSFunc("SLN", 3), new XLSFunc("SYD", 4),
            new XLSFunc("DDB", 4, 5),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("INDIRECT", 1, 2),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("CLEAN", 1), new XLSFunc("MDETERM", 1), new XLSFunc("MINVERSE", 1), new XLSFunc("MMULT", 2),
            new XLSFunc("unsupported"),
            new XLSFunc("IPMT", 4, 6), new XLSFunc("PPMT", 4, 6), new XLSFunc("COUNTA", 1, 30),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("PRODUCT", 1, 30), new XLSFunc("FACT", 1),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("DPRODUCT", 3), new XLSFunc("ISNONTEXT", 1), new XLSFunc("STDEVP", 1, 30), new XLSFunc("VARP", 1, 30),
            new XLSFunc("DSTDEVP", 3), new XLSFunc("DVARP", 3), new XLSFunc("TRUNC", 1, 2), new XLSFunc("ISLOGICAL", 1),
            new XLSFunc("DCOUNTA", 3),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("USDOLLAR", 1, 2), new XLSFunc("FINDB", 2, 3), new XLSFunc("SEARCHB", 2, 3), new XLSFunc("REPLACEB", 4),
            new XLSFunc("LEFTB", 1, 2), new XLSFunc("RIGHTB", 1, 2), new XLSFunc("MIDB", 3), new XLSFunc("LENB", 1),
            new XLSFunc("ROUNDUP", 2), new XLSFunc("ROUNDDOWN", 2), new XLSFunc("ASC", 1), new XLSFunc("DBSC", 1),
            new XLSFunc("RANK", 1, 3),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("ADDRESS", 2, 5), new XLSFunc("DAYS360", 2, 3), new XLSFunc("TODAY"), new XLSFunc("VDB", 5, 7),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("MEDIAN", 1, 30), new XLSFunc("SUMPRODUCT", 1, 30), new XLSFunc("SINH", 1), new XLSFunc("COSH", 1),
            new XLSFunc("TANH", 1), new XLSFunc("ASINH", 1), new XLSFunc("ACOSH", 1), new XLSFunc("ATANH", 1),
            new XLSFunc("DGET", 3),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("INFO", 1),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("DB", 4, 5),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("FREQUENCY", 2),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("EXTERN.CALL"),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("ERROR.TYPE", 1),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("AVEDEV", 1, 30), new XLSFunc("BETADIST", 3, 5), new XLSFunc("GAMMALN", 1), new XLSFunc("BETAINV", 3, 5),
            new XLSFunc("BINOMDIST", 4), new XLSFunc("CHIDIST", 2), new XLSFunc("CHIINV", 2), new XLSFunc("COMBIN", 2),
            new XLSFunc("CONFIDENCE", 3), new XLSFunc("CRITBINOM", 3), new XLSFunc("EVEN", 1), new XLSFunc("EXPONDIST", 3),
            new XLSFunc("FDIST", 3), new XLSFunc("FINV", 3), new XLSFunc("FISHER", 1), new XLSFunc("FISHERINV", 1),
            new XLSFunc("FLOOR", 2), new XLSFunc("GAMMADIST", 4), new XLSFunc("GAMMAINV", 3), new XLSFunc("CEILING", 2),
            new XLSFunc("HYPGEOMVERT", 4), new XLSFunc("LOGNORMDIST", 3), new XLSFunc("LOGINV", 3), new XLSFunc("NEGBINOMDIST", 3),
            new XLSFunc("NORMDIST", 4), new XLSFunc("NORMSDIST", 1), new XLSFunc("NORMINV", 3), new XLSFunc("MNORMSINV", 1),
            new XLSFunc("STANDARDIZE", 3), new XLSFunc("ODD", 1), new XLSFunc("PERMUT", 2), new XLSFunc("POISSON", 3),
            new XLSFunc("TDIST", 3), new XLSFunc("WEIBULL", 4), new XLSFunc("SUMXMY2", 2), new XLSFunc("SUMX2MY2", 2),
            new XLSFunc("SUMX2PY2", 2), new XLSFunc("CHITEST", 2), new XLSFunc("CORREL", 2), new XLSFunc("COVAR", 2),
            new XLSFunc("FORECAST", 3), new XLSFunc("FTEST", 2), new XLSFunc("INTERCEPT", 2), new XLSFunc("PEARSON", 2),
            new XLSFunc("RSQ", 2), new XLSFunc("STEYX", 2), new XLSFunc("SLOPE", 2), new XLSFunc("TTEST", 4),
            new XLSFunc("PROB", 3, 4), new XLSFunc("DEVSQ", 1, 30), new XLSFunc("GEOMEAN", 1, 30), new XLSFunc("HARMEAN", 1, 30),
            new XLSFunc("SUMSQ", 1, 30), new XLSFunc("KURT", 1, 30), new XLSFunc("SKEW", 1, 30), new XLSFunc("ZTEST", 2, 3),
            new XLSFunc("LARGE", 2), new XLSFunc("SMALL", 2), new XLSFunc("QUARTILE", 2), new XLSFunc("PERCENTILE", 2),
            new XLSFunc("PERCENTRANK", 2, 3), new XLSFunc("MODE", 1, 30), new XLSFunc("TRIMMEAN", 2), new XLSFunc("TINV", 2),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("CONCATENATE", 1, 30), new XLSFunc("POWER", 2),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("RADIANS", 1), new XLSFunc("DEGREES", 1), new XLSFunc("SUBTOTAL", 2, 30), new XLSFunc("SUMIF", 2, 3),
            new XLSFunc("COUNTIF", 2), new XLSFunc("COUNTBLANK", 1),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("ISPMT", 4), new XLSFunc("DATEDIF", 3), new XLSFunc("DATESTRING", 1), new XLSFunc("NUMBERSTRING", 2),
            new XLSFunc("ROMAN", 1, 2),
            new XLSFunc("unsupported"), new XLSFunc("unsupported"), new XLSFunc("unsupported"),
            new XLSFunc("GETPIVOTDATA", 2, 30), new XLSFunc("HYPERLINK", 1, 2), new XLSFunc("PHONETIC", 1), new XLSFunc("AVERAGEA", 1, 30),
            new XLSFunc("MAXA", 1, 30), new XLSFunc("MINA", 1, 30), new XLSFunc("STDEVPA", 1, 30), new XLSFunc("VARPA", 1, 30),
            new XLSFunc("STDEVA", 1, 30), new XLSFunc("VARA", 1, 30), new XLSFunc("BAHTTEXT", 1), new XLSFunc("THAIDAYOFWEEK", 1),
            new XLSFunc("THAIDIGIT", 1), new XLSFunc("THAIMONTHOFYEAR", 1), new XLSFunc("THAINUMSOUND", 1), new XLSFunc("THAINUMSTRING", 1),
            new XLSFunc("THAISTRINGLENGTH", 1), new XLSFunc("ISTHAIDIGIT", 1), new XLSFunc("ROUNDBAHTDOWN", 1), new XLSFunc("ROUNDBAHTUP", 1),
            new XLSFunc("THAIYEAR", 1), new XLSFunc("RTD"), new XLSFunc("ISHYPERLINK", 1)
        };

        /// <summary>
        /// Characters that end an operand in CompileFormula and that FollowsOperand treats as not
        /// ending one. ':', '!', '$' and '.' are absent, so ranges, sheet-qualified references and
        /// decimals stay one operand.
        /// </summary>
        private static char[] Delimiters = new char[] { '+', '-', '%', '*', '/', '^', '&', '<', '=', '>', ',', ' ', ';', '(', ')' };

        /// <summary>
        /// Tokenizer states
        /// </summary>
        internal enum State
        {
            /// <summary>
            /// Nothing read yet; in ParseAreaRef also the state just after ':'.
            /// </summary>
            StartState,
            GotDigit,
            /// <summary>
            /// One or more column letters have been read.
            /// </summary>
            GotLetter,
            /// <summary>
            /// A leading '$' has been read; letters, or digits in a row-only part, may follow.
            /// </summary>
            GotAbsRef1,
            /// <summary>
            /// A '$' read after the letters; only digits may follow.
            /// </summary>
            GotAbsRef2,
            /// <summary>
            /// Reading row digits; only more digits may follow.
            /// </summary>
            WhiteRowNumber,
            WhiteName
        }

	}
}
