/*
 * Wraps the framework HMACMD5 keyed hash and calls Initialize before each ComputeHash, returning a
 * 16-byte digest of the given data.
 */
namespace Md5Hashing {
using System.Security.Cryptography;
internal class HmacMd5Hash : KeyedHashBase {
internal const int DigestLength = 16;
private System.Security.Cryptography.HMACMD5 hmac;
public HmacMd5Hash(byte[] key) {
hmac = new System.Security.Cryptography.HMACMD5(key);
}
public byte[] ComputeDigest(byte[] data) {
hmac.Initialize();
return hmac.ComputeHash(data);
}
public int Size {
get { return DigestLength; }
}
}
}
