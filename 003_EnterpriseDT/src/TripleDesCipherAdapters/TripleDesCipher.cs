using fAc4woXPr9b2SsXR5rig;
using vIcn9OXQLlbC3E31iHO3;

namespace TripleDesCipherAdapters
{

	internal class TripleDesCipher : CipherTransform
	{
		private TripleDesEngine engine;

		public TripleDesCipher(byte[] key)
		{
			engine = new TripleDesEngine();
			engine.TiqXQ31SXUE(key);
		}

		public TripleDesCipher(byte[] key, byte[] iv)
		{
			engine = new TripleDesEngine();
			// The IV goes to the engine before the key. The one-argument constructor sets no IV.
			engine.rWOXQm5UrjB(iv);
			engine.TiqXQ31SXUE(key);
		}

		public void Encrypt(byte[] input, int inputOffset, int length, byte[] output, int outputOffset)
		{
			engine.mo5XQ5vIR2K(input, inputOffset, length, output, outputOffset);
		}

		public void Decrypt(byte[] input, int inputOffset, int length, byte[] output, int outputOffset)
		{
			engine.KZsXQquuRS5(input, inputOffset, length, output, outputOffset);
		}

		/// <summary>
		/// Fixed at 8 bytes, the 64-bit Triple DES block.
		/// </summary>
		public int BlockSize
		{
			get
			{
				return 8;
			}
		}
	}
}
