using System;

namespace Bytescout.XLS.Formula
{
    /// <summary>
    /// Kind of a formula token.
    /// </summary>
    internal enum TokenTypes
    {
        Operand,
        ConstantOperand,
        BinaryOperator,
        UnaryOperator,
        FunctionOperator,
        Special
    }

    /// <summary>
    /// BIFF8 formula token codes (ptg). The R, V and A variants are the reference, value and array
    /// classes of one token. tOpenParen and tCloseParen are not stored in files: the formula
    /// compiler uses them as markers on its operator stack.
    /// </summary>
    internal enum BIFFTOKENCODE : byte
    {
        tExp = 0x01,
        tTbl = 0x02,
        tAdd = 0x03,
        tSub = 0x04,
        tMul = 0x05,
        tDiv = 0x06,
        tPower = 0x07,
        tConcat = 0x08,
        tLT = 0x09,
        tLE = 0x0A,
        tEQ = 0x0B,
        tGE = 0x0C,
        tGT = 0x0D,
        tNE = 0x0E,
        tIsect = 0x0F,
        tList = 0x10,
        tRange = 0x11,
        tUplus = 0x12,
        tUminus = 0x13,
        tPercent = 0x14,
        tParen = 0x15,
        tMissArg = 0x16,
        tStr = 0x17,
        tAttr = 0x19,
        tErr = 0x1C,
        tBool = 0x1D,
        tInt = 0x1E,
        tNum = 0x1F,
        tArrayR = 0x20,
        tFuncR = 0x21,
        tFuncVarR = 0x22,
        tNameR = 0x23,
        tRefR = 0x24,
        tAreaR = 0x25,
        tMemAreaR = 0x26,
        tRefErrR = 0x2A,
        tAreaErrR = 0x2B,
        tRefNR = 0x2C,
        tAreaNR = 0x2D,
        tNameXR = 0x39,
        tRef3dR = 0x3A,
        tArea3dR = 0x3B,
        tRefErr3dR = 0x3C,
        tAreaErr3dR = 0x3D,
        tArrayV = 0x40,
        tFuncV = 0x41,
        tFuncVarV = 0x42,
        tNameV = 0x43,
        tRefV = 0x44,
        tAreaV = 0x45,
        tMemAreaV = 0x46,
        tRefErrV = 0x4A,
        tAreaErrV = 0x4B,
        tRefNV = 0x4C,
        tAreaNV = 0x4D,
        tNameXV = 0x59,
        tRef3dV = 0x5A,
        tArea3dV = 0x5B,
        tRefErr3dV = 0x5C,
        tAreaErr3dV = 0x5D,
        tArrayA = 0x60,
        tFuncA = 0x61,
        tFuncVarA = 0x62,
        tNameA = 0x63,
        tRefA = 0x64,
        tAreaA = 0x65,
        tMemAreaA = 0x66,
        tRefErrA = 0x6A,
        tAreaErrA = 0x6B,
        tRefNA = 0x6C,
        tAreaNA = 0x6D,
        tNameXA = 0x79,
        tRef3dA = 0x7A,
        tArea3dA = 0x7B,
        tRefErr3dA = 0x7C,
        tAreaErr3dA = 0x7D,
        tOpenParen = 0xF0,
        tCloseParen = 0xF1
    }

    /// <summary>
    /// Evaluates a built-in function on its argument values.
    /// </summary>
    internal delegate object FunctionHandler(object[] args);

    /// <summary>
    /// One built-in function: its name, its least and greatest number of arguments, and the
    /// handler that evaluates it, if any.
    /// </summary>
    internal class XLSFunc
    {
        internal string Name;
        internal int MinPar;
        internal int MaxPar;
        internal FunctionHandler Func;

        internal XLSFunc(string name) : this(name, 0, 0, null) { }

        internal XLSFunc(string name, FunctionHandler func) : this(name, 0, 0, func) { }

        internal XLSFunc(string name, int par) : this(name, par, par, null) { }

        internal XLSFunc(string name, int par, FunctionHandler func) : this(name, par, par, func) { }

        internal XLSFunc(string name, int minPar, int maxPar) : this(name, minPar, maxPar, null) { }

        internal XLSFunc(string name, int minPar, int maxPar, FunctionHandler func)
        {
            Name = name;
            MinPar = minPar;
            MaxPar = maxPar;
            Func = func;
        }
    }
}
