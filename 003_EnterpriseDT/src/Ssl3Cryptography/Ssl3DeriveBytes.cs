/*
 * Produces an SSL 3.0 style byte stream from a master secret and two 32-byte random values.
 * NextBlock builds each 16-byte block as MD5(secret + SHA1(salt + secret + seed)). GetBytes hands
 * out bytes from the current block, pulls new blocks when needed and keeps unused bytes for the
 * next call. Reset restarts the stream at the first block, and Dispose wipes the hash objects and
 * the byte arrays.
 */
using System;
using System.Security.Cryptography;

namespace Ssl3Cryptography
{
    internal class Ssl3DeriveBytes : DeriveBytes, IDisposable
    {
        private byte[] secret;
        private byte[] buffer;
        private byte[] seed;
        private bool disposed;
        private MD5 md5;
        private SHA1 sha1;
        private int iteration;

        public Ssl3DeriveBytes(byte[] masterSecret, byte[] clientRandom, byte[] serverRandom, bool clientRandomFirst)
        {
			if (masterSecret == null || clientRandom == null || serverRandom == null)
                throw new ArgumentNullException();
            if (clientRandom.Length != 32 || serverRandom.Length != 32)
                throw new ArgumentException();
            disposed = false;
            // The secret is cloned, so Dispose clears only this copy and not the caller's array.
            secret = (byte[])masterSecret.Clone();
            seed = new byte[64];
            // The 64-byte seed joins the two random values in the order the caller picks.
            if (clientRandomFirst)
            {
                Buffer.BlockCopy(clientRandom, 0, seed, 0, 32);
                Buffer.BlockCopy(serverRandom, 0, seed, 32, 32);
            }
            else
            {
                Buffer.BlockCopy(serverRandom, 0, seed, 0, 32);
                Buffer.BlockCopy(clientRandom, 0, seed, 32, 32);
            }
            md5 = new MD5CryptoServiceProvider();
            sha1 = new SHA1CryptoServiceProvider();
            this.Reset();
        }

		protected byte[] NextBlock()
        {
            // Blocks are numbered 1 to 26, so at most 26 × 16 = 416 bytes can be produced before
            // Reset.
            if (iteration > 26)
                throw new CryptographicException("The SSL3 pseudo random function can only output 416 bytes.");
            // The salt for block n is n bytes, each equal to 64 + n. Block 1 gets one byte of 65,
            // and block 2 gets two bytes of 66.
            byte[] saltChar = new byte[iteration];
            for (int i = 0; i < saltChar.Length; i++)
                saltChar[i] = (byte)(64 + iteration);
            sha1.TransformBlock(saltChar, 0, saltChar.Length, saltChar, 0);
            sha1.TransformBlock(secret, 0, secret.Length, secret, 0);
            sha1.TransformFinalBlock(seed, 0, seed.Length);
            md5.TransformBlock(secret, 0, secret.Length, secret, 0);
            md5.TransformFinalBlock(sha1.Hash, 0, 20);
            saltChar = md5.Hash;
            // Both hashes are reinitialized so that the next block starts from a clean state.
            sha1.Initialize();
            md5.Initialize();
            iteration++;
            return saltChar;
        }

		public override byte[] GetBytes(int bytesNumber)
        {
            if (disposed)
                throw new ObjectDisposedException(this.GetType().FullName);
            if (bytesNumber < 0)
                throw new ArgumentException();

            // A request for zero bytes returns an empty array and leaves the buffer as it is.
            byte[] rVal = new byte[bytesNumber];
            int pos = 0;
            while (pos < rVal.Length)
            {
                // Example: with 16 buffered bytes and a request for 20, the first pass copies all
                // 16 and fetches the next block. The second pass copies 4 and keeps the other 12
                // in the buffer for the next call.
                if (pos + buffer.Length >= bytesNumber)
                {
                    Buffer.BlockCopy(buffer, 0, rVal, pos, bytesNumber - pos);
                    byte[] tmp = new byte[buffer.Length - (bytesNumber - pos)];
                    Buffer.BlockCopy(buffer, buffer.Length - tmp.Length, tmp, 0, tmp.Length);
                    buffer = tmp;
                    pos = rVal.Length;
                }
                else
                {
                    Buffer.BlockCopy(buffer, 0, rVal, pos, buffer.Length);
                    pos += buffer.Length;
                    buffer = NextBlock();
                }
            }
            return rVal;
        }

		public override void Reset()
        {
            if (disposed)
                throw new ObjectDisposedException(this.GetType().FullName);
            iteration = 1;
            // After Reset, block 1 is in the buffer and iteration is 2.
            buffer = NextBlock();
        }

		public void Dispose()
        {
            if (!disposed)
            {
                disposed = true;
                if (md5 != null)
                    md5.Clear();
                if (sha1 != null)
                    sha1.Clear();
                if (secret != null)
                    Array.Clear(secret, 0, secret.Length);
                if (buffer != null)
                    Array.Clear(buffer, 0, buffer.Length);
                if (seed != null)
                    Array.Clear(seed, 0, seed.Length);
            }
        }

		~Ssl3DeriveBytes()
        {
            Dispose();
        }
    }
}
