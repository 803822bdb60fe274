/*
 * Exposes a CipherEngine through the CipherTransform interface. The engine is keyed once in the
 * constructor, and every Encrypt, Decrypt and BlockSize call forwards to its like-named member.
 */
using CipherEngines;
using CipherTransforms;

namespace KeyedCipherAdapters
{

	internal class KeyedCipher : CipherTransform
	{
		private CipherEngine engine;

		public KeyedCipher(byte[] key, byte[] iv)
		{
			engine = new CipherEngine();
			// The IV goes in before the key, as in the sibling adapters.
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
				return engine.GetBlockSize();
			}
		}
	}
}
