/*
 * Chains three DES ciphers, keyed from consecutive 8-byte slices of one key, as
 * encrypt-decrypt-encrypt over 8-byte blocks. Decrypt runs the stages in reverse order, each
 * inverted.
 */
using Q7ErSU50ceWn3kdEDmO;
using C6h1Z35fOW8ti1paw67;

namespace Cryptography 
{
	// composite encryption
	internal class TripleDesCipher : BlockCipher 
	{
		private DesCipher firstCipher;
		private DesCipher secondCipher;
		private DesCipher thirdCipher;
	
		public TripleDesCipher(byte[] key) 
		{
			firstCipher = new DesCipher();
			secondCipher = new DesCipher();
			thirdCipher = new DesCipher();
			// Offsets 0, 8 and 16 give each cipher its own slice of the same key array.
			firstCipher.SetKey(key,0);
			secondCipher.SetKey(key,8);
			thirdCipher.SetKey(key,16);
		}
		
		//plaintextとciphertextは互いに重なっていても良いことにする
		public void Encrypt(byte[] plaintext, int plaintextOffset, int length, byte[] ciphertext, int ciphertextOffset) 
		{
			var tmp = new byte[length];
			firstCipher.Encrypt(plaintext, plaintextOffset, length, ciphertext, ciphertextOffset);
			// The middle result goes into tmp, so the third stage reads from a separate array from
			// the one it writes.
			secondCipher.Decrypt(ciphertext, ciphertextOffset, tmp.Length, tmp, 0);
			thirdCipher.Encrypt(tmp,0,tmp.Length,ciphertext, ciphertextOffset);
		}
		
		public void Decrypt(byte[] input, int inputOffset, int length, byte[] output, int outputOffset) 
		{
			var tmp = new byte[length];
			// Undoes Encrypt by inverting the third, then second, then first stage.
			thirdCipher.Decrypt(input, inputOffset, length, output, outputOffset);
			secondCipher.Encrypt(output, outputOffset, tmp.Length, tmp, 0);
			firstCipher.Decrypt(tmp, 0, tmp.Length, output, outputOffset);
		}
	
		public int BlockSize =>
			//MAGIC: blocksize of composite encryption
		    8;
	}
}
