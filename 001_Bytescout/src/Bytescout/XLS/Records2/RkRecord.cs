/*
 * Reads a cell holding one RK-encoded number at body offset 6 and decodes it with DecodeRk, which
 * MulRkRecord also uses.
 */
namespace Bytescout.XLS.Records2 {
    using System;


    internal class RkRecord : CellRecord {
        internal RkRecord(byte[] data) : 
                this(data, 0) {
        }

        internal RkRecord(byte[] data, uint offset) : 
                base(data, offset) {
        }

        public static double DecodeRk(uint rk) {
            double num;
            // Flag 2 marks a signed 30-bit integer in the upper bits; without it those bits form
            // the high half of a double. Flag 1 divides by 100, so 403 gives 100, then 1.
            if (((rk & 2) 
                        == 2)) {
                num = (((int)(rk)) >> 2);
            }
            else {
                num = System.BitConverter.Int64BitsToDouble((((long)((rk 
                                & 4294967292))) 
                                << 32));
            }
            if (((rk & 1) 
                        == 1)) {
                num /= 100;
            }
            return num;
        }
        public double Value {
            get {
                return RkRecord.DecodeRk(this.ReadUInt32(6));
            }
        }
    }
}
