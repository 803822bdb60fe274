using AtX2LhXskeY6NmZefo8S;
using fAc4woXPr9b2SsXR5rig;

namespace KeyedBlockCipherAdapters
{

	/// <summary>
	/// Uses the same engine and setup order as KeyedCipher, but encrypts and decrypts through
	/// different engine methods.
	/// </summary>
	internal class KeyedBlockCipher : CipherTransform
	{
		private CipherEngine engine;

		public KeyedBlockCipher(byte[] key, byte[] iv)
		{
			engine = new CipherEngine();
			engine.gwUXsoH5krm(iv);
			engine.JPiXsVTiwgv(key);
		}

		public void Encrypt(byte[] input, int inputOffset, int length, byte[] output, int outputOffset)
		{
			engine.FfJXsHRZCet(input, inputOffset, length, output, outputOffset);
		}

		public void Decrypt(byte[] input, int inputOffset, int length, byte[] output, int outputOffset)
		{
			engine.ox2Xsa4l9PZ(input, inputOffset, length, output, outputOffset);
		}

		/// <summary>
		/// Taken from the engine rather than fixed.
		/// </summary>
		public int BlockSize
		{
			get
			{
				return engine.B7OXsluq9we();
			}
		}
	}
}
