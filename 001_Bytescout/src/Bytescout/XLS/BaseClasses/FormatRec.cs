using System;

namespace Bytescout.XLS.BaseClasses
{
    /// <summary>
    /// Struct for number format rec (internal)
    /// </summary>
    internal struct FormatRec
    {
        /// <summary>
        /// Indices below 164 belong to the built-in table, from 164 up to the custom table in
        /// NumberFormatTable.
        /// </summary>
        public ushort Index;// Index for number format
        public string FomatString; // Format string

        public FormatRec(ushort index, string str)
        {
            Index = index;
            FomatString = str;
        }
    }
}
