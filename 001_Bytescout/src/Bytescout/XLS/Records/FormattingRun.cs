/*
 * Pairs a character index with a font index, each stored as 16 bits.
 */
using System;

namespace Bytescout.XLS.Records
{
    struct FormattingRun
    {
      public UInt16 IndChar;
      public UInt16 IndFont;

      public FormattingRun(UInt16 Char,UInt16 Font)
      {
        IndChar = Char;
        IndFont = Font;
      }
      
    }
    
}
