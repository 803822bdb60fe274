using System;
using EnterpriseDT.Net.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.Crypto;
using DB7U9MrPqq2sT2mPo1e;
namespace TruncatedMacs
{
	/// <summary>
	/// Wrapper for the <see cref="HMACMD5"/> class that adds 
	/// <see cref="MacAlgorithmBase"/> support, truncating the mac to 12 bytes
	/// </summary>
	internal class TruncatedHmacMd5 : MacAlgorithmBase
	{
		internal const int DigestSize = 16;

		internal const int TruncatedDigestSize = 12;

		#region SSHMac

		/// <summary>
		/// Creates a new instance of this class.
		/// </summary>
		/// <param name="key">Key data to generate mac</param>
		public TruncatedHmacMd5(byte[] key) : base()
		{
			hasher = new HMACMD5(key);
		}
		public override byte[] ComputeHash(byte[] buf)
		{
			// The full 16-byte HMAC is computed first, then cut to its leading 12 bytes.
			byte[] result = base.ComputeHash(buf);

			byte[] mac = new byte[TruncatedDigestSize];
			Array.Copy(result, 0, mac, 0, TruncatedDigestSize);

			return mac;
		}

		public override byte[] TransformFinalBlock(byte[] inputBuffer, int offset, int count)
		{
			// The final-block path truncates the same way, so streamed and one-shot hashes give
			// the same 12-byte result.
			byte[] result = base.TransformFinalBlock(inputBuffer, offset, count);

			byte[] mac = new byte[TruncatedDigestSize];
			Array.Copy(result, 0, mac, 0, TruncatedDigestSize);

			return mac;
		}

		/// <summary>
		/// Reports 12 so readers take exactly 12 MAC bytes off the wire.
		/// </summary>
		public override int Size
		{
			get
			{
				return TruncatedDigestSize;
			}
		}

		#endregion
	}
}
