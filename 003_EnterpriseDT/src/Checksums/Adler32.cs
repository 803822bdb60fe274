/*
 * Computes an Adler-32 checksum that continues from a previous value. The low 16 bits hold the
 * running byte sum and the high 16 bits hold the sum of those sums, both taken modulo 65521.
 */
namespace Checksums
{
	sealed class Adler32
	{
		private const int NMax = 5552;

		public Adler32()
		{
			
		}

		internal long Update(long adler, byte [] buf, int index, int len)
		{

			/* NOTE: We only use the Update() method to reset the checksum;
			 * this is why we don't expect to have to deal with null objects
			 * here.
			 */
			if (buf == null)
			{
				return 1L;
			}

			// For example, starting from 1 and adding the byte 0x61 gives sum1 = 98 and sum2 = 98,
			// so the result is 0x00620062.
			long sum1 = 65535L & adler;
			long sum2 = (adler >> 16) & 65535L;

			while (len > 0) 
			{
				// The sums are reduced only after each block of at most NMax bytes. The loop below
				// is unrolled to 16 bytes per pass, and the do-while handles the remainder one
				// byte at a time.
				int blockLength = len < NMax ? len : NMax;
				len -= blockLength;
				while (blockLength >= 16) 
				{
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					sum1 += buf[index++]&0xFF; sum2 += sum1;
					
					blockLength -= 16;
				}
				if (blockLength != 0) 
				{
					do
					{
						sum1 += buf[index++]&0xFF; sum2 += sum1;
					}while(--blockLength != 0);
				}
				sum1 %= 65521L;
				sum2 %= 65521L;
			}
			return (sum2 << 16 | sum1);
		}
	}
}
