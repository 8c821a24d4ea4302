using System;

namespace BiffExport
{
    static class MathHelper
    {
        /// <summary>
        /// Integer ceiling division through double, e.g. CeilDivide(7, 2) gives 4 and CeilDivide(8,
        /// 2) gives 4.
        /// </summary>
        public static int CeilDivide(int dividend, int divisor)
        {
            return (int)Math.Ceiling((double)dividend / (double)divisor);
        }
    }
}
