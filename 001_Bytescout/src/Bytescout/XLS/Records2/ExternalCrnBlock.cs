/*
 * Groups a CrnRecord header with the ValueRangeRecord entries that follow it, so SupBook can write
 * them back out together in their original order.
 */
namespace Bytescout.XLS.Records2 {
    using System;
    using System.Collections.Generic;


    internal class ExternalCrnBlock {
        private CrnRecord header;
        private System.Collections.Generic.List<ValueRangeRecord> crns;

        public ExternalCrnBlock(CrnRecord xct) {
            this.header = xct;
            // CRNCount only sets the initial capacity; AddCrn may add more or fewer entries than
            // it states.
            this.crns = new System.Collections.Generic.List<ValueRangeRecord>(((int)(xct.CRNCount)));
        }

        public void AddCrn(ValueRangeRecord crn) {
            this.crns.Add(crn);
        }

        public byte[] ToBytes() {
            System.Collections.Generic.List<byte> resultList = new System.Collections.Generic.List<byte>();
            resultList.AddRange(this.header.GetRecordBytes());
            for (int i = 0; (i < this.crns.Count); i++) {
                resultList.AddRange(this.crns[i].GetRecordBytes());
            }
            return resultList.ToArray();
        }
    }
}
