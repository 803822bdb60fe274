/*
 * Adapts a TripleDesEngine to CipherTransform, with or without an IV, and forwards encryption and
 * decryption to the engine.
 */
using CipherTransforms;
using TripleDesEngines;

namespace TripleDesCipherAdapters
{

	internal class TripleDesCipher : CipherTransform
	{
		private TripleDesEngine engine;

		/// <summary>
		/// This constructor leaves the engine's IV unset and applies only the key.
		/// </summary>
		public TripleDesCipher(byte[] key)
		{
			engine = new TripleDesEngine();
			engine.SetKey(key);
		}

		public TripleDesCipher(byte[] key, byte[] iv)
		{
			engine = new TripleDesEngine();
			engine.SetIV(iv);
			engine.SetKey(key);
		}

		public void Encrypt(byte[] input, int inputOffset, int length, byte[] output, int outputOffset)
		{
			engine.Encrypt(input, inputOffset, length, output, outputOffset);
		}

		public void Decrypt(byte[] input, int inputOffset, int length, byte[] output, int outputOffset)
		{
			engine.Decrypt(input, inputOffset, length, output, outputOffset);
		}

		public int BlockSize
		{
			get
			{
				// Returns a constant 8 rather than reading the block size from the engine.
				return 8;
			}
		}
	}
}
