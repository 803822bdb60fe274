/*
 * Wraps the framework's HMACSHA512, keyed with the given key, in KeyedHashBase and reports a fixed
 * 64-byte digest size.
 */
using System.Security.Cryptography;
using KeyedHashSupport;

namespace HmacSha512Support
{
	internal class HmacSha512 : KeyedHashBase
	{
		internal const int DigestLength = 64;

		internal const int MacLength = 64;

		public HmacSha512(byte[] digestKey)
		{
			this.hashAlgorithm = new HMACSHA512(digestKey);
		}

		/// <summary>
		/// Size of digest in bytes (always 64).
		/// </summary>
		public override int Size
		{
			get
			{
				return 64;
			}
		}
	}
}
