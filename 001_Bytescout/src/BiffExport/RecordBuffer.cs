/*
 * Accumulates record bytes in a growable list: records are appended at the end, a 20-byte header
 * record can be put in front afterwards, and bytes already written can be patched in place before
 * the whole is copied out.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Text;

using Bytescout.MSCompoundFile;
using Bytescout.XLS.BaseClasses;
using Bytescout.XLS.Constants;

namespace BiffExport
{
	internal class RecordBuffer
	{
		protected System.Collections.Generic.List<byte> Bytes;
		public RecordBuffer()
		{
			this.Bytes = new System.Collections.Generic.List<byte>();
		}

		protected void PrependBytes( byte[] data)
		{
			this.Bytes.InsertRange(0, data);
		}

		
		internal void AppendBytes( byte[] data)
		{
			this.Bytes.AddRange( data);
		}

		/// <summary>
		/// The whole span must lie inside the buffer: with 10 bytes held, offset 8 with 2 bytes
		/// fits, but 3 bytes throws.
		/// </summary>
		internal void OverwriteAt( byte[] data, int offset)
		{
			if(offset >= 0 && offset + data.Length <= this.Bytes.Count)
			{
				for(int i=0;i<data.Length; i++)
				{
					this.Bytes[offset+i] = data[i];
				}
				return ;
			}
			throw new System.IndexOutOfRangeException("IndexOutOfRange");
		}

		/// <summary>
		/// Builds a 4-byte header (id 0x0809, body length 16) plus a 16-byte body in the machine's
		/// byte order, then prepends it, so it lands first even when called after the body records
		/// are appended.
		/// </summary>
		internal void WriteBof( BIFFTYPE type)
		{
			int sVal = 16;
			byte[] inner = new byte[sVal + 4];

			BitConverter.GetBytes((ushort)0x0809).CopyTo( inner, 0 );
			BitConverter.GetBytes((ushort)sVal).CopyTo( inner, 2 ); 

			BitConverter.GetBytes((ushort)0x0600).CopyTo( inner, 4 );
			BitConverter.GetBytes((ushort)type).CopyTo( inner, 6 );

			BitConverter.GetBytes((ushort)0x0dbb).CopyTo( inner, 8 );
			BitConverter.GetBytes((ushort)0x07cc).CopyTo( inner, 10 );
			
			

			BitConverter.GetBytes((uint)0x00000041).CopyTo( inner, 12 );

			BitConverter.GetBytes((uint)0x00000006).CopyTo( inner, 16 );

			this.PrependBytes( inner );
		}

		 
		internal void AppendEof()
		{
			byte[] inner = new byte[4];
			// Header only: a zero length field means this record has no body.
			BitConverter.GetBytes((ushort)0x000A).CopyTo( inner, 0 );
			BitConverter.GetBytes((ushort)0x0000).CopyTo( inner, 2 );
			this.AppendBytes( inner );
		}

		public int DataSize
		{
			get{ return this.Bytes.Count;}
		}
        public byte[] ToBytes()
        {
            return this.Bytes.ToArray();
        }

        public void Reset()
        {
            this.Bytes.Clear();
        }
	}
}
