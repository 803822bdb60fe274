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

		/// <summary>
		/// Expects a DER SEQUENCE (0x30) of six INTEGERs (0x02) in this order: version, p, q, g, y,
		/// x. The version is read and discarded.
		/// </summary>
		public static DsaKeyData ReadKey(DerReader reader){
			// sequence
			reader.WGUbpd7Sc(0x30);
			reader.po() ;
			// version
			reader.WGUbpd7Sc(0x02);
			reader.pn();
			// p
			reader.WGUbpd7Sc(0x02);
			byte[] p = reader.pn();
			// q
			reader.WGUbpd7Sc(0x02);
			byte[] q = reader.pn();
			// g
			reader.WGUbpd7Sc(0x02);
			byte[] g = reader.pn();
			// y
			reader.WGUbpd7Sc(0x02);
			byte[] y = reader.pn();
			// x
			reader.WGUbpd7Sc(0x02);
			byte[] x = reader.pn();


			// The constructor takes x before y, the reverse of the order in which they are read,
			// so the arguments are swapped deliberately.
			return new DsaKeyData(new BigNumber(p), new BigNumber(q),
				new BigNumber(g), new BigNumber(x), new BigNumber(y));
		}
	}
}
