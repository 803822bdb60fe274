/*
 * Holds the five DSA key numbers: p, q, g, private x and public y. ReadKey builds them from a DER
 * sequence. It checks the INTEGER tag before each field, skips the version, then reads p, q, g, y
 * and x in that order.
 */
using d2SaJyPMKi0iPPcejHv;
using ax;

namespace KeyStorage
{
	internal class DsaKeyData
	{
		BigNumber prime;
		BigNumber subprime;
		BigNumber generator;
		BigNumber privateValue;
		BigNumber publicValue;


		public DsaKeyData(BigNumber p, BigNumber q, BigNumber g, BigNumber x, BigNumber y){
			prime = p;
			subprime = q;
			generator = g;
			privateValue = x;
			publicValue = y;
		}

		/// <summary>
		/// Generator (g)
		/// </summary>
		public BigNumber GetGenerator(){
			return generator;
		}

		/// <summary>
		/// Prime (p)
		/// </summary>
		public BigNumber GetPrime(){
			return prime;
		}
		/// <summary>
		/// Subprime (q)
		/// </summary>
		public BigNumber GetSubprime(){
			return subprime;
		}

		/// <summary>
		/// Private value (x)
		/// </summary>
		public BigNumber GetPrivateValue(){
			return privateValue;
		}

		/// <summary>
		/// Public value (y)
		/// </summary>
		public BigNumber GetPublicValue(){
			return publicValue;
		}

		public static DsaKeyData ReadKey(DerReader reader){
			// sequence
			reader.ExpectByte(0x30);
			reader.po() ;
			// version
			reader.ExpectByte(0x02);
			// The version integer is read and discarded; its value is not checked.
			reader.ReadLengthPrefixedBytes();
			// p
			reader.ExpectByte(0x02);
			byte[] p = reader.ReadLengthPrefixedBytes();
			// q
			reader.ExpectByte(0x02);
			byte[] q = reader.ReadLengthPrefixedBytes();
			// g
			reader.ExpectByte(0x02);
			byte[] g = reader.ReadLengthPrefixedBytes();
			// y
			reader.ExpectByte(0x02);
			byte[] y = reader.ReadLengthPrefixedBytes();
			// x
			reader.ExpectByte(0x02);
			byte[] x = reader.ReadLengthPrefixedBytes();


			// The encoding stores y before x, but the constructor takes x before y, so the last
			// two arguments are swapped here.
			return new DsaKeyData(new BigNumber(p), new BigNumber(q),
				new BigNumber(g), new BigNumber(x), new BigNumber(y));
		}
	}
}
