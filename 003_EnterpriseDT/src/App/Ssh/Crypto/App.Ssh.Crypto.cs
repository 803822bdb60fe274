namespace App.Ssh.Crypto {
    using System.Security.Cryptography;
    using bx;
    using SshBlockCiphers;

    /// <summary>
    /// Implements Triple DES (EDE) with three keys.
    /// </summary>
    class TripleDesCipher : BlockCipherBase {
        /// <summary>
        /// DES keys and blocks are both 8 bytes, so this one constant serves as key size, block
        /// size and step; the key offsets are 0, 8 and 16.
        /// </summary>
        private const int DES_KEY_SIZE = 8;

        private DesEngine firstCipher;
        private DesEngine secondCipher;
        private DesEngine thirdCipher;

        /// <summary>
        /// Constructs a cipher from a 24 byte key. The first 8 bytes
        /// of the key are used as the first key,
        /// the next 8 as the second, and the last 8 as the third.
        /// (i.e. EDE)
        /// </summary>
        /// <param name="key">the <I>complete</I> key, the key required
        /// for each of the single DES blocks is derived from this key</param>
        public TripleDesCipher(byte[] key) :
                    base() {
            firstCipher = new DesEngine();
            secondCipher = new DesEngine();
            thirdCipher = new DesEngine();

            // The key must hold at least 24 bytes, one 8-byte key for each engine.
            firstCipher.SetKey(key, 0);
            secondCipher.SetKey(key, DES_KEY_SIZE);
            thirdCipher.SetKey(key, 2*DES_KEY_SIZE);
        }

        /// <summary>
        /// Constructor with IV to maintain OpenSSH compatibility
        /// </summary>
        public TripleDesCipher(byte[] key, byte[] iv) :
                    base() {
            firstCipher = new DesEngine();
            // All three engines start from the same IV and are chained on the same block below.
            firstCipher.SetIV(iv);
            secondCipher = new DesEngine();
            secondCipher.SetIV(iv);
            thirdCipher = new DesEngine();
            thirdCipher.SetIV(iv);

            firstCipher.SetKey(key, 0);
            secondCipher.SetKey(key, DES_KEY_SIZE);
            thirdCipher.SetKey(key, 2*DES_KEY_SIZE);
        }


        /// <summary>
        /// Encipher the specified number of bytes from the
        /// input array, placing the result into the
        /// output array
        /// </summary>
        /// <param name="input">input array of bytes to encipher</param>
        /// <param name="inOffset">offset into input array from which to start
        /// enciphering</param>
        /// <param name="length">number of bytes to encipher</param>
        /// <param name="output">output array where the enciphered
        /// bytes are written</param>
        /// <param name="outOffset">offset into output array to write
        /// results</param>
        public void Encrypt(byte[] input, int inOffset, int length, byte[] output, int outOffset) {
            // Holds the middle step's result so the output block is not overwritten before the
            // third step reads it.
            byte[] tempResult = new byte[DES_KEY_SIZE];

            // multiple of block size
            for (int i=0; i<length; i += DES_KEY_SIZE) {
                // encipher
                firstCipher.EncryptBlock(
                    input, inOffset+i, DES_KEY_SIZE, output, outOffset+i);

                // decipher with next key
                secondCipher.DecryptBlock(
                    output, outOffset+i, DES_KEY_SIZE, tempResult, 0);

                // encipher with last key
                thirdCipher.EncryptBlock(
                    tempResult, 0, DES_KEY_SIZE, output, outOffset+i);

                // update the IV
                firstCipher.UpdateIV(output, outOffset+i);
                // All three engines chain on the final ciphertext block, not their own
                // intermediate output; Decrypt must chain on that same block.
                secondCipher.UpdateIV(output, outOffset+i);
                thirdCipher.UpdateIV(output, outOffset+i);
            }
        }

        /// <summary>
        /// Decipher the specified number of bytes from the
        /// input array, placing the result into the
        /// output array
        /// </summary>
        /// <param name="input">input array of bytes to decipher</param>
        /// <param name="inOffset">offset into input array from which to start
        /// deciphering</param>
        /// <param name="length">number of bytes to decipher</param>
        /// <param name="output">output array where the deciphered
        /// bytes are written</param>
        /// <param name="outOffset">offset into output array to write
        /// results</param>
        public void Decrypt(byte[] input, int inOffset, int length, byte[] output, int outOffset) {
            byte[] tempResult = new byte[DES_KEY_SIZE];

            // multiple of block size
            for (int i=0; i<length; i += DES_KEY_SIZE) {

                // Decryption undoes the steps in reverse: decrypt with the third key, encrypt with
                // the second, decrypt with the first.
                thirdCipher.DecryptBlock(
                        input, inOffset+i, DES_KEY_SIZE, output, outOffset+i);
                secondCipher.EncryptBlock(
                    output, outOffset+i, DES_KEY_SIZE, tempResult, 0);
                firstCipher.DecryptBlock(
                        tempResult, 0, DES_KEY_SIZE, output, outOffset+i);

                // update the IV
                thirdCipher.UpdateIV(input, inOffset+i);
                // The IVs come from input after output has been written, so input and output must
                // not overlap for them to match Encrypt's chaining.
                secondCipher.UpdateIV(input, inOffset+i);
                firstCipher.UpdateIV(input, inOffset+i);
            }
        }

        /// <value>
        /// The cipher block size  for this cipher - 8 bytes
        /// </value>
        public int BlockSize {
            // Callers should pass lengths that are multiples of this; each loop step handles a
            // full 8 bytes.
            get {
                return DES_KEY_SIZE;
            }
        }
    }
}
