/*
 * An abstract MD4 hash base with a 128-bit hash size. Its factory returns an
 * Md4CryptoServiceProvider for "MD4" in any letter case or for one fixed provider name. Any other
 * name, including null, returns null.
 */
using System.Security.Cryptography ;
using System ;

namespace HashAlgorithms
{
	internal abstract class Md4Hash : HashAlgorithm
	{
		public Md4Hash()
		{
			HashSizeValue = 128;
		}
		public static Md4Hash Create()
		{
			return CreateByName("MD4");
		}
		public static Md4Hash CreateByName(string name)
		{
			try
			{
				if (name.ToUpper() == "MD4" || name.ToLower() == "org.mentalis.security.cryptography.md4cryptoserviceprovider")
					return new Md4Providers.Md4CryptoServiceProvider();
			}
			catch
			{
			}
			return null;
		}
	}
}
