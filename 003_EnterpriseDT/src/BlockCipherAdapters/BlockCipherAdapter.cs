using Ciphers;
using BlockCipherEngines;

namespace BlockCipherAdapters
{
	/// <summary>
	/// Wrapper for the <see cref="BlockCipherEngine"/> class that adds <see cref="ISymmetricCipher"/>
	/// support
	/// </summary>
	internal class BlockCipherAdapter : ISymmetricCipher
	{
		#region Cipher

		private BlockCipherEngine engine;

		/// <summary>
		/// Creates an new instance of this class.
		/// </summary>
		/// <param name="key">Key block used to encrypt/decrypt data</param>
		/// <param name="iv">Initialisation vector</param>
		public BlockCipherAdapter(byte[] key, byte[] iv) : base()
		{
			engine = new BlockCipherEngine();
			// The IV is set before the key; keep this order when changing the setup.
			engine.SetIV(iv);
			engine.SetKey(key);
		}

		#endregion

		#region CipherBase

		/// <summary>
		/// Encrypt the supplied data
		/// </summary>
		/// <param name="buf">buffer containing data to encrypt</param>
		/// <param name="bufOffset">offset within buffer of start of data</param>
		/// <param name="bufLen">length of data to encrypt</param>
		/// <param name="output">buffer to store encrypted data in</param>
		/// <param name="outputOffset">offset within buffer to store encrypted data</param>
		public void Encrypt(byte[] buf, int bufOffset, int bufLen, byte[] output, int outputOffset)
		{
			engine.Encrypt(buf, bufOffset, bufLen, output, outputOffset);
		}
		/// <summary>
		/// Decrypt the supplied data
		/// </summary>
		/// <param name="buf">buffer containing data to decrypt</param>
		/// <param name="bufOffset">offset within buffer of start of data</param>
		/// <param name="bufLen">length of data to decrypt</param>
		/// <param name="output">buffer to store decrypted data in</param>
		/// <param name="outputOffset">offset within buffer to store decrypted data</param>
		public void Decrypt(byte[] buf, int bufOffset, int bufLen, byte[] output, int outputOffset)
		{
			engine.Decrypt(buf, bufOffset, bufLen, output, outputOffset);
		}

		/// <summary>
		/// Get the block size used by this algorithm
		/// </summary>
		public int BlockSize
		{
			get
			{
				return engine.GetBlockSize();
			}
		}

		#endregion
	}
}
