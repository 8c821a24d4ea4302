/*
 * Holds the summary properties of a compound document as public fields. The four timestamps are
 * stored only as raw FILETIME pairs, which internal code can fill directly. The DateTime
 * properties convert between those pairs and UTC values on every access. Because this is a struct,
 * the property setters change only the instance they are called on, so setting a time on a copy
 * leaves the original unchanged.
 */
using System;

namespace Bytescout.MSCompoundFile
{
    /// <summary>
    /// Summary information of a compound document
    /// </summary>
    [global::System.Serializable]
    public struct SummaryInformation
    {
        public short Codepage;

        // app info
        public string Title;
        public string Subject;
        public string Author;
        public string Keywords;
        public string Comments;
        public string Template;
        public string LastAuthor;
        //<Binary data, this is not used in the program>
        public string RevisionNumber;
        //<Edit time, use EditTime property>
        //<Last printed date, use LastPrinted>
        //<Create datetime, use CreateDateTime>
        //<Last saved datetime, use LastSavedDateTime>
        public int PageCount;
        public int WordCount;
        public int CharCount;
        //<Thumbnail, not used in the program>
        public string ApplicationName;
        public int Security;

        /// <summary>
        /// Edit time
        /// </summary>
        public DateTime EditTime
        {
            get
            {
                // Joins the two 32-bit halves into one 64-bit file time. The low half is cast to
                // uint so a negative int is not sign-extended. For example, a low half of -1 adds
                // 4294967295 instead of subtracting 1. FromFileTimeUtc throws for a negative
                // result.
                long ft = ((long)EditFILETIME.dwHighDateTime << 32) + (uint)EditFILETIME.dwLowDateTime;
                return DateTime.FromFileTimeUtc(ft);
            }
            set
            {
                // Splits the UTC file time into halves. The low 32 bits are masked and then
                // wrapped into an int, and the high 32 bits come from the shift. The getters
                // rebuild the same 64-bit value from these two halves.
                long ft = value.ToFileTimeUtc();
                EditFILETIME.dwLowDateTime = (int)(ft & 0xFFFFFFFF);
                EditFILETIME.dwHighDateTime = (int)(ft >> 32);
            }
        }

        /// <summary>
        /// Last printed
        /// </summary>
        public DateTime LastPrinted
        {
            get
            {
                long ft = ((long)LastPrintedFILETIME.dwHighDateTime << 32) + (uint)LastPrintedFILETIME.dwLowDateTime;
                return DateTime.FromFileTimeUtc(ft);
            }
            set
            {
                long ft = value.ToFileTimeUtc();
                LastPrintedFILETIME.dwLowDateTime = (int)(ft & 0xFFFFFFFF);
                LastPrintedFILETIME.dwHighDateTime = (int)(ft >> 32);
            }
        }

        /// <summary>
        /// Create datetime
        /// </summary>
        public DateTime CreateDateTime
        {
            get
            {
                long ft = ((long)CreateFILETIME.dwHighDateTime << 32) + (uint)CreateFILETIME.dwLowDateTime;
                return DateTime.FromFileTimeUtc(ft);
            }
            set
            {
                long ft = value.ToFileTimeUtc();
                CreateFILETIME.dwLowDateTime = (int)(ft & 0xFFFFFFFF);
                CreateFILETIME.dwHighDateTime = (int)(ft >> 32);
            }
        }

        /// <summary>
        /// Last saved datetime
        /// </summary>
        public DateTime LastSavedDateTime
        {
            get
            {
                long ft = ((long)LastSavedFILETIME.dwHighDateTime << 32) + (uint)LastSavedFILETIME.dwLowDateTime;
                return DateTime.FromFileTimeUtc(ft);
            }
            set
            {
                long ft = value.ToFileTimeUtc();
                LastSavedFILETIME.dwLowDateTime = (int)(ft & 0xFFFFFFFF);
                LastSavedFILETIME.dwHighDateTime = (int)(ft >> 32);
            }
        }

        // time
        internal System.Runtime.InteropServices.ComTypes.FILETIME EditFILETIME;
        /// <summary>
        /// These fields and EditFILETIME are the only stored state for the four DateTime
        /// properties.
        /// </summary>
        internal System.Runtime.InteropServices.ComTypes.FILETIME LastPrintedFILETIME;
        internal System.Runtime.InteropServices.ComTypes.FILETIME CreateFILETIME;
        internal System.Runtime.InteropServices.ComTypes.FILETIME LastSavedFILETIME;
    } // struct SummaryInformation

}
