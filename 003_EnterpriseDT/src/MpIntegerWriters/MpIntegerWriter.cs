using EnterpriseDT.Util;
using LL1fsfXsgIQ2M4hiePXh;

namespace MpIntegerWriters
{

	internal class MpIntegerWriter : BinaryDataWriter
	{
		public override void Write(BigInteger value)
		{
			byte[] array;
			array = value.getBytes();
			int num;
			// A leading zero byte is dropped from both the bit count and the data.
			if (array[0] != 0)
			{
				num = 0;
			}
			else
			{
				num = 1;
			}
			int num2;
			num2 = num;
			int num3;
			// The bit count is whole bytes times 8, written as two big-endian bytes. For example,
			// 3 bytes give 00 18.
			num3 = (array.Length - num2) * 8;
			int num4;
			num4 = num3 & 65280;
			num4 >>= 8;
			RuNXsBtxoWq.WriteByte((byte)num4);
			num4 = num3 & 255;
			RuNXsBtxoWq.WriteByte((byte)num4);
			RuNXsBtxoWq.Write(array, num2, array.Length - num2);
		}
	}
}
