/*
 * Maps the two supported SSH MAC algorithms, HMAC-SHA1 and HMAC-MD5, to keyed-hash objects, key
 * sizes and wire names, and parses names back. Any other value throws a protocol exception.
 */
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
namespace Ssh.MacAlgorithms
{
	internal class MacAlgorithmHelper
	{
		public static KeyedHashing.KeyedHashBase CreateMac(MACAlgorithm algorithm, byte[] key)
		{
			switch (algorithm)
			{
			case MACAlgorithm.HMACSHA1:
				return new Sha1Hashing.HmacSha1Hash(key);
			case MACAlgorithm.HMACMD5:
				return new Md5Hashing.HmacMd5Hash(key);
			default:
				throw new SshExceptions.SshProtocolException("unknown algorithm" + algorithm);
			}
		}
		public static int GetMacKeySize(MACAlgorithm algorithm)
		{
			// Key sizes equal each hash's digest length: 20 bytes for SHA-1 and 16 for MD5.
			return algorithm switch
			{
				MACAlgorithm.HMACSHA1 => 20, 
				MACAlgorithm.HMACMD5 => 16, 
				_ => throw new SshExceptions.SshProtocolException("unknown algorithm" + algorithm), 
			};
		}
		internal static string GetAlgorithmName(MACAlgorithm algorithm)
		{
			return algorithm switch
			{
				MACAlgorithm.HMACSHA1 => "hmac-sha1", 
				MACAlgorithm.HMACMD5 => "hmac-md5", 
				_ => throw new SshExceptions.SshProtocolException("unknown algorithm" + algorithm), 
			};
		}
		internal static MACAlgorithm ParseAlgorithm(string text)
		{
			// Names must match exactly, so "HMAC-SHA1" is rejected.
			if (text == "hmac-sha1")
			{
				return MACAlgorithm.HMACSHA1;
			}
			if (text == "hmac-md5")
			{
				return MACAlgorithm.HMACMD5;
			}
			throw new SshExceptions.SshProtocolException("Unknown algorithm " + text);
		}
	}
}
