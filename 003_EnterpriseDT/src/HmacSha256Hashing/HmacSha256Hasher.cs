/*
 * Supplies a keyed HMAC-SHA256 to HashWrapper, whose hashes are always 32 bytes long.
 */
namespace HmacSha256Hashing;
using HashWrapping;
using System.Security.Cryptography;

internal class HmacSha256Hasher : HashWrapper
{
       internal const int HashLength = 32;

       internal const int KeyLength = 32;

       public HmacSha256Hasher(byte[] key)
       {
               // The key goes to HMACSHA256 unchanged; nothing here checks it against KeyLength.
               hashAlgorithm = new HMACSHA256(key);
       }

       public override int Size
       {
               get
               {
                       return 32;
               }
       }
}
