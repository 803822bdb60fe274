/*
 * An HMAC-SHA1 digest that wraps the framework's HMACSHA1, keyed by the bytes given to the
 * constructor.
 */
using HmacDigestSupport;
using System.Security.Cryptography;

namespace Hashing.Sha1
{
    internal class HmacSha1Digest : HmacBase
    {
        public HmacSha1Digest(byte[] key)
        {
            this.hashAlgorithm = new HMACSHA1(key);
        }

        /// <summary>
        /// HMAC-SHA1 output is 160 bits, which is 20 bytes.
        /// </summary>
        public override int HashSize()
        {
            return 20;
        }

        internal const int DigestBytes = 20;

        internal const int DigestLength = 20;
    }
}
