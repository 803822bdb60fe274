/*
 * Chains three DES engines, keyed from consecutive 8-byte slices of one key, to encrypt and
 * decrypt whole 8-byte blocks, feeding each ciphertext block back to every engine through
 * UpdateIV.
 */
using MJH5PMhWTOScm0gCobH;
using Qb0oU7h5uSPm0sUAp8e;
namespace TripleDesCbcCiphers
{
	//
	//	3DES CBC Mode
	//	

	internal class TripleDesCipher : BlockCipher
	{
		private DesEngine firstDes;

		private DesEngine secondDes;

		private DesEngine thirdDes;

		public TripleDesCipher(byte[] key)
		{
			firstDes = new DesEngine();
			secondDes = new DesEngine();
			thirdDes = new DesEngine();
			// Keys start at offsets 0, 8 and 16, so the key must hold at least 24 bytes.
			firstDes.SetKey(key, 0);
			secondDes.SetKey(key, 8);
			thirdDes.SetKey(key, 16);
		}

		public TripleDesCipher(byte[] key, byte[] staticarea)
		{
			firstDes = new DesEngine();
			// All three engines get the same starting IV before being keyed.
			firstDes.SetIV(staticarea);
			secondDes = new DesEngine();
			secondDes.SetIV(staticarea);
			thirdDes = new DesEngine();
			thirdDes.SetIV(staticarea);
			firstDes.SetKey(key, 0);
			secondDes.SetKey(key, 8);
			thirdDes.SetKey(key, 16);
		}

		public void Encrypt(byte[] src, int s_off, int s_len, byte[] dest, int d_off)
		{
			byte[] tmp = new byte[8];
			for (int i = 0; i < s_len; i += 8)
			{
				// Encrypt, decrypt, encrypt, with tmp holding the middle stage; the resulting
				// ciphertext block in dest is then passed to every engine's UpdateIV.
				firstDes.EncryptBlock(src, s_off + i, 8, dest, d_off + i);
				secondDes.DecryptBlock(dest, d_off + i, 8, tmp, 0);
				thirdDes.EncryptBlock(tmp, 0, 8, dest, d_off + i);
				firstDes.UpdateIV(dest, d_off + i);
				secondDes.UpdateIV(dest, d_off + i);
				thirdDes.UpdateIV(dest, d_off + i);
			}
		}

		public void Decrypt(byte[] src, int s_off, int s_len, byte[] dest, int d_off)
		{
			byte[] tmp = new byte[8];
			for (int i = 0; i < s_len; i += 8)
			{
				// Reverses encryption by running the stages third, second, first; the engines are
				// updated with the incoming ciphertext block from src.
				thirdDes.DecryptBlock(src, s_off + i, 8, dest, d_off + i);
				secondDes.EncryptBlock(dest, d_off + i, 8, tmp, 0);
				firstDes.DecryptBlock(tmp, 0, 8, dest, d_off + i);
				thirdDes.UpdateIV(src, s_off + i);
				secondDes.UpdateIV(src, s_off + i);
				firstDes.UpdateIV(src, s_off + i);
			}
		}

		public int BlockSize
		{
			get
			{
				return 8;
			}
		}
	}

}
