/*
 * An HMAC-SHA512 digest that wraps the framework's HMACSHA512, keyed by the given bytes.
 */
using HmacDigestSupport;
using System.Security.Cryptography;

namespace HmacSha512Digests
{
    internal class HmacSha512Digest : HmacBase
    {
        public HmacSha512Digest(byte[] key)
        {
            this.hashAlgorithm = new HMACSHA512(key);
        }

        /// <summary>
        /// HMAC-SHA512 output is 512 bits, which is 64 bytes.
        /// </summary>
        public override int HashSize()
        {
            return 64;
        }

        internal const int BlockSize = 64;

        internal const int KeyLength = 64;
    }
}
