/*
 * Works on multi-word unsigned integers stored as equal-length uint arrays through NatHelper
 * routines. ModInverse copies b into u and starts v at one. It then alternately strips trailing
 * zero bits with ReduceEven, which applies a to the partner array as it shifts, and reduces pair
 * (u, v) or (a3, b3) by the other until NatHelper.FuarK68YDVl holds. ComputeResult then writes c.
 * GenerateRandom draws values no wider than its argument's top word.
 */
using System;

using NatHelpers;

using Org.BouncyCastle.Security;

namespace ModularArithmetic
{
	internal abstract class ModularInverse
	{
		private static readonly SecureRandom random = new SecureRandom();

		public static void ModInverse(uint[] a, uint[] b, uint[] c)
		{
			int len = a.Length;
			// A b for which aonrKI6JFBS holds is rejected; if FuarK68YDVl holds instead, b is
			// copied to c unchanged.
			if (NatHelper.aonrKI6JFBS(len, b))
			{
				throw new ArgumentException("cannot be 0", "x");
			}
			if (NatHelper.FuarK68YDVl(len, b))
			{
				Array.Copy(b, 0, c, 0, len);
				return;
			}

			uint[] u = NatHelper.iXXrKyMYZYw(len, b);
			uint[] v = NatHelper.aIHrKXpBVcT(len);
			v[0] = 1;
			int uvShift = 0;
			// After this, u[0] is odd whenever u is nonzero, since ReduceEven strips all trailing
			// zero bits.
			if ((u[0] & 1) == 0)
			{
				ReduceEven(a, u, len, v, ref uvShift);
			}
			if (NatHelper.FuarK68YDVl(len, u))
			{
				ComputeResult(a, uvShift, v, c);
				return;
			}

			uint[] a3 = NatHelper.iXXrKyMYZYw(len, a);
			uint[] b3 = NatHelper.aIHrKXpBVcT(len);
			int ouShift = 0;
			// Shrinks while the top words of both u and a3 are zero and never grows back, so
			// ReduceEven shifts only live words.
			int uvuoSize = len;
			while (true)
			{
				while (u[uvuoSize - 1] == 0 && a3[uvuoSize - 1] == 0)
				{
					--uvuoSize;
				}
				if (NatHelper.ebWrK82TZj4(len, u, a3))
				{
					NatHelper.X19rT0FuN3K(len, a3, u);
					uvShift += NatHelper.X19rT0FuN3K(len, b3, v) - ouShift;
					ReduceEven(a, u, uvuoSize, v, ref uvShift);
					if (NatHelper.FuarK68YDVl(len, u))
					{
						ComputeResult(a, uvShift, v, c);
						return;
					}
				}
				else
				{
					NatHelper.X19rT0FuN3K(len, u, a3);
					ouShift += NatHelper.X19rT0FuN3K(len, v, b3) - uvShift;
					ReduceEven(a, a3, uvuoSize, b3, ref ouShift);
					if (NatHelper.FuarK68YDVl(len, a3))
					{
						ComputeResult(a, ouShift, b3, c);
						return;
					}
				}
			}
		}

		public static uint[] GenerateRandom(uint[] m)
		{
			int len = m.Length;
			uint[] s = NatHelper.aIHrKXpBVcT(len);
			uint m_msw = m[len - 1];
			// Smears the top set bit downward, e.g. 0x00050000 becomes 0x0007FFFF; the draw
			// repeats while ebWrK82TZj4(len, s, m) holds.
			m_msw |= m_msw >> 1;
			m_msw |= m_msw >> 2;
			m_msw |= m_msw >> 4;
			m_msw |= m_msw >> 8;
			m_msw |= m_msw >> 16;

			do
			{
				byte[] rndBytes = new byte[len << 2];
				random.NextBytes(rndBytes);
				ByteWordConverters.ByteToWordConverter.s7Mr6HEFnSE(rndBytes, 0, s);

				s[len - 1] &= m_msw;
			}
			while (NatHelper.ebWrK82TZj4(len, s, m));

			return s;
		}

		public static void AddMod(uint[] x, uint[] y, uint[] quot, uint[] z)
		{
			int length = x.Length;
			uint c = NatHelper.iV0rK5hkRO6(length, y, quot, z);
			if (c != 0)
			{
				NatHelper.X19rT0FuN3K(length, x, z);
			}
		}

		public static void SubtractMod(uint[] x, uint[] y, uint[] quot, uint[] z)
		{
			int length = x.Length;
			int c = NatHelper.e15rTUaZuEu(length, y, quot, z);
			if (c != 0)
			{
				NatHelper.JF3rKNIc1s1(length, x, z);
			}
		}

		private static void ComputeResult(uint[] g, int uShift, uint[] u, uint[] z)
		{
			if (uShift < 0)
			{
				NatHelper.iV0rK5hkRO6(g.Length, u, g, z);
			}
			else
			{
				Array.Copy(u, 0, z, 0, g.Length);
			}
		}

		private static void ReduceEven(uint[] x, uint[] y, int yLen, uint[] z, ref int zShift)
		{
			int len = x.Length;
			int totalShift = 0;
			// Each zero low word counts 32 steps: a zero y[0] that then holds 0x8 gives totalShift
			// 32 + 3 = 35.
			while (y[0] == 0)
			{
				NatHelper.EjurKLjjwSN(yLen, y, 0);
				totalShift += 32;
			}
			int shift = CountTrailingZeros(y[0]);
			if (shift > 0)
			{
				NatHelper.MU3rK3O8jsU(yLen, y, shift, 0);
				totalShift += shift;
			}

			for (int i = 0; i < totalShift; ++i)
			{
				// An odd z has x applied by JF3rKNIc1s1 or X19rT0FuN3K, chosen by zShift's sign,
				// and the return value is added to zShift.
				if ((z[0] & 1) != 0)
				{
					if (zShift < 0)
					{
						zShift += (int)NatHelper.JF3rKNIc1s1(len, x, z);
					}
					else
					{
						zShift += NatHelper.X19rT0FuN3K(len, x, z);
					}
				}
				NatHelper.AMurKbDbicb(len, z, (uint)zShift);
			}
		}

		/// <summary>
		/// Needs nonzero input, since zero never leaves the loop; 12 (binary 1100) gives 2.
		/// </summary>
		private static int CountTrailingZeros(uint x)
		{
			int n = 0;
			while ((x & 1) == 0)
			{
				x >>= 1;
				++n;
			}
			return n;
		}
	}
}
