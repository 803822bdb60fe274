/*
 * Cipher contract that transforms a byte range of one array into another array at doffset,
 * exposing BlockSize.
 */
namespace Ciphers {
	internal interface ISymmetricCipher {
		void   Encrypt(byte[] data0, int offset, int length, 
			byte[] data1, int doffset);
		void   Decrypt(byte[] data0, int offset, 
			int length, byte[] data1, int doffset);
		int    BlockSize
			{ get; }
	}
}
