using System;

namespace Bytescout.XLS.BaseClasses
{
    /// <summary>
    /// Worksheet view options
    /// </summary>
    public struct ViewOptions
    {
        /// <summary>
        /// Creates ViewOptions struct
        /// </summary>
        internal ViewOptions(UInt16 options)
        { this.options = options; }

        /// <summary>
        /// Gets or sets property to show or hide worksheet grid lines
        /// </summary>
        public bool ShowGridLines
        {
            get
            {
                // Each flag is one bit of the 16-bit options word: 0x2 grid lines, 0x4 headers,
                // 0x10 zero values.
                return (options & 0x2) == 0x2;
            }
            set
            {
                // Clearing with a 16-bit mask such as 0xfffd keeps all other bits, so setters do
                // not disturb each other.
                if (value)
                    options |= 0x2;
                else
                    options &= 0xfffd;
            }
        }

        /// <summary>
        /// Gets or sets property to show or hide worksheet headers
        /// </summary>
        public bool ShowSheetHeaders
        {
            get
            {
                return (options & 0x4) == 0x4;
            }
            set
            {
                if (value)
                    options |= 0x4;
                else
                    options &= 0xfffb;
            }
        }
        /// <summary>
        /// Gets or sets property to show or hide zero values
        /// </summary>
        public bool ShowZeroValues
        {
            get
            {
                return (options & 0x10) == 0x10;
            }
            set
            {
                if (value)
                    options |= 0x10;
                else
                    options &= 0xffef;
            }
        }

        /// <summary>
        /// Raw option bits; any bits not exposed here are carried through unchanged.
        /// </summary>
        internal UInt16 options;
        
    }
}
