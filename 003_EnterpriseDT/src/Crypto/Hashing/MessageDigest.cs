/*
 * Base for 128-bit hash algorithms whose factory maps "MD2" in any case, or one longer fixed name
 * in lower case, to an Md2Implementation, returning null for any other or failing name.
 */
using System.Security.Cryptography;
using Md2Digests;

namespace Crypto.Hashing
{
	internal abstract class MessageDigest : HashAlgorithm
	{
		public MessageDigest()
		{
			HashSizeValue = 128;
		}

		public static MessageDigest CreateMd2()
		{
			return CreateByName("MD2");
		}

		public static MessageDigest CreateByName(string name)
		{
			try
			{
				if (name.ToUpper() == "MD2" || name.ToLower() == "enterprisedt.mentalis.security.cryptography.md2cryptoserviceprovider")
				{
					return new Md2Implementation();
				}
			}
			catch
			{
			}
			return null;
		}
	}
}
