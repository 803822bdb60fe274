using AtX2LhXskeY6NmZefo8S;
using fAc4woXPr9b2SsXR5rig;

namespace KeyedCipherAdapters
{

	/// <summary>
	/// Shares the engine type and IV-then-key setup with KeyedBlockCipher. Only the encrypt and
	/// decrypt calls differ.
	/// </summary>
	internal class KeyedCipher : CipherTransform
	{
		private CipherEngine engine;

		public KeyedCipher(byte[] key, byte[] iv)
		{
			engine = new CipherEngine();
			engine.gwUXsoH5krm(iv);
			engine.JPiXsVTiwgv(key);
		}

		public void Encrypt(byte[] input, int inputOffset, int length, byte[] output, int outputOffset)
		{
			engine.TFbXs0CCgNW(input, inputOffset, length, output, outputOffset);
		}

		public void Decrypt(byte[] input, int inputOffset, int length, byte[] output, int outputOffset)
		{
			engine.xPyXsJe9Oy9(input, inputOffset, length, output, outputOffset);
		}

		public int BlockSize
		{
			get
			{
				return engine.B7OXsluq9we();
			}
		}
	}
}
