/*
 * Wraps a keyed HMAC-MD5 computation in the shared hash base and reports its 16-byte output size.
 */
using HmacMd5Support;
namespace HmacMd5
{
	internal class HmacMd5Digest : HashAlgorithmBase
	{
		internal const int HashSize = 16;

		internal const int DigestSize = 16;

		public HmacMd5Digest(byte[] key)
		{
			hashAlgorithm = new EnterpriseDT.Net.Ssh.Tallelio.Crypto.HMACMD5(key);
		}

		public override int Size
		{
			get
			{
				return DigestSize;
			}
		}
	}

}
