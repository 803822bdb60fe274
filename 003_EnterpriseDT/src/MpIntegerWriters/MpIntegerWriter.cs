/*
 * Writes a big integer as a two-byte big-endian bit count followed by its bytes, dropping one
 * leading zero byte.
 */
using EnterpriseDT.Util;
using LL1fsfXsgIQ2M4hiePXh;

namespace MpIntegerWriters
{

	internal class MpIntegerWriter : BinaryDataWriter
	{
		public override void Write(BigInteger value)
		{
			byte[] bytes;
			bytes = value.getBytes();
			int offset;
			if (bytes[0] != 0)
			{
				offset = 0;
			}
			else
			{
				offset = 1;
			}
			int bitCount;
			// Whole bytes are counted times eight. For example, bytes 00 80 give offset 1 and a
			// count of 8, written as 00 08 and then 80.
			bitCount = (bytes.Length - offset) * 8;
			int lengthByte;
			lengthByte = bitCount & 65280;
			lengthByte >>= 8;
			RuNXsBtxoWq.WriteByte((byte)lengthByte);
			lengthByte = bitCount & 255;
			RuNXsBtxoWq.WriteByte((byte)lengthByte);
			RuNXsBtxoWq.Write(bytes, offset, bytes.Length - offset);
		}
	}
}
