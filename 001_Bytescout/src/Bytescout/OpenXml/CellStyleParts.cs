using Bytescout.XLS.Constants;
namespace Bytescout.OpenXml
{
    /// <summary>
    /// Alignment element of a cell format.
    /// </summary>
    internal struct Alignment
    {
        public AlignmentHorizontal horizontal;
        public AlignmentVertical vertical;
        public ReadingOrder readingOrder;
        public byte indent;
        public byte textRotation;
        public bool shrinkToFit;
        public bool wrapText;
    }
    /// <summary>
    /// Protection element of a cell format.
    /// </summary>
    internal struct Protection
    {
        public bool hidden;
        public bool locked;
    }
    /// <summary>
    /// Border element: one line per edge, plus the diagonal flags.
    /// </summary>
    internal struct Border
    {
        public BorderStyle left;
        public BorderStyle right;
        public BorderStyle top;
        public BorderStyle bottom;
        public BorderStyle diagonal;
        public BorderStyle horizontal;
        public BorderStyle vertical;
        public bool diagonalDown;
        public bool diagonalUp;
    }
}
