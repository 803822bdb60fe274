/*
 * Wraps a CipherEngine as a CipherTransform: the constructor sets the engine up from an IV and a
 * key, and each encrypt, decrypt and block-size call goes straight through to it.
 */
using CipherEngines;
using CipherTransforms;

namespace KeyedBlockCipherAdapters
{

	internal class KeyedBlockCipher : CipherTransform
	{
		private CipherEngine engine;

		public KeyedBlockCipher(byte[] key, byte[] iv)
		{
			engine = new CipherEngine();
			// The IV is set before the key, matching the other adapters here.
			engine.SetIV(iv);
			engine.SetKey(key);
		}

		public void Encrypt(byte[] input, int inputOffset, int length, byte[] output, int outputOffset)
		{
			engine.FfJXsHRZCet(input, inputOffset, length, output, outputOffset);
		}

		public void Decrypt(byte[] input, int inputOffset, int length, byte[] output, int outputOffset)
		{
			engine.ox2Xsa4l9PZ(input, inputOffset, length, output, outputOffset);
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
