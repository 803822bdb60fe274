/*
 * Derives a byte stream from a secret and two 32-byte random values using the SSL 3.0 MD5/SHA-1
 * construction, exposed as a DeriveBytes. The constructor copies the secret, orders the randoms
 * into a 64-byte seed and loads the first block through Reset. GetBytes then hands out bytes from
 * that pending block and calls NextBlock for more, so successive calls continue one stream until
 * 26 blocks (416 bytes) are used. Dispose zeroes the stored secret, seed and buffers.
 */
using system = System;
using security = System.Security;
using cryptography = System.Security.Cryptography;

namespace Ssl3
{
    internal class Ssl3Prf : cryptography.DeriveBytes, system.IDisposable
    {
        public Ssl3Prf(system.Byte[] secret, system.Byte[] clientRandom, system.Byte[] serverRandom, system.Boolean clientServer)
        {
            if (secret == null || clientRandom == null || serverRandom == null)
            {
                throw new system.ArgumentNullException();
            }
            if (clientRandom.Length != 32 || serverRandom.Length != 32)
            {
                throw new system.ArgumentException();
            }
            disposed = false;
            // Cloning the secret stops later changes to the caller's array, or clearing of it,
            // from affecting the output.
            this.secret = (system.Byte[])secret.Clone();
            seed = new system.Byte[64];
            // The flag sets the seed order: true puts clientRandom first, and false puts
            // serverRandom first.
            if (clientServer)
            {
                system.Array.Copy(clientRandom, 0, seed, 0, 32);
                system.Array.Copy(serverRandom, 0, seed, 32, 32);
            }
            else
            {
                system.Array.Copy(serverRandom, 0, seed, 0, 32);
                system.Array.Copy(clientRandom, 0, seed, 32, 32);
            }
            md5 = new cryptography.MD5CryptoServiceProvider();
            sha1 = new cryptography.SHA1CryptoServiceProvider();
            Reset();
        }

        /// <summary>
        /// Block n hashes n bytes of value 64+n ('A', 'BB', 'CCC', ...) followed by the secret and
        /// the seed with SHA-1. MD5 then hashes the secret followed by that 20-byte digest, giving
        /// 16 bytes. The iteration is capped at 26, so at most 26 × 16 = 416 bytes exist.
        /// </summary>
        protected system.Byte[] NextBlock()
        {
            if (iteration > 26)
            {
                throw new cryptography.CryptographicException("The SSL3 pseudo random function can only output 416 bytes.");
            }
            system.Byte[] block = new system.Byte[iteration];
            for (system.Int32 i = 0; i < block.Length; i++)
            {
                block[i] = (system.Byte)(64 + iteration);
            }
            sha1.TransformBlock(block, 0, block.Length, block, 0);
            sha1.TransformBlock(secret, 0, secret.Length, secret, 0);
            sha1.TransformFinalBlock(seed, 0, seed.Length);
            md5.TransformBlock(secret, 0, secret.Length, secret, 0);
            md5.TransformFinalBlock(sha1.Hash, 0, 20);
            block = md5.Hash;
            // Resets both hash objects so the next block starts from a clean state.
            sha1.Initialize();
            md5.Initialize();
            iteration++;
            return block;
        }

        /// <summary>
        /// Copies from pending, pulls new blocks as needed and keeps leftover bytes for the next
        /// call. For example, with 16 pending bytes and count 20, all 16 are copied, a new block
        /// arrives, 4 more are copied and 12 remain pending. A count of 0 returns an empty array.
        /// </summary>
        public override system.Byte[] GetBytes(system.Int32 count)
        {
            if (disposed)
            {
                throw new system.ObjectDisposedException(this.GetType().FullName);
            }
            if (count < 0)
            {
                throw new system.ArgumentException();
            }
            system.Byte[] output = new system.Byte[count];
            int i = 0;
            while (i < output.Length)
            {
                if (i + pending.Length >= count)
                {
                    system.Array.Copy(pending, 0, output, i, count - i);
                    system.Byte[] rest = new system.Byte[pending.Length - (count - i)];
                    system.Array.Copy(pending, pending.Length - rest.Length, rest, 0, rest.Length);
                    pending = rest;
                    i = output.Length;
                }
                else
                {
                    system.Array.Copy(pending, 0, output, i, pending.Length);
                    i += pending.Length;
                    pending = NextBlock();
                }
            }
            return output;
        }

        /// <summary>
        /// Restarts the stream at iteration 1, so the next GetBytes repeats the output from its
        /// first byte.
        /// </summary>
        public override void Reset()
        {
            if (disposed)
            {
                throw new system.ObjectDisposedException(this.GetType().FullName);
            }
            iteration = 1;
            pending = NextBlock();
        }

        public void Dispose()
        {
            if (!disposed)
            {
                disposed = true;
                if (md5 != null) md5.Clear();
                if (sha1 != null) sha1.Clear();
                if (secret != null) system.Array.Clear(secret, 0, secret.Length);
                if (pending != null) system.Array.Clear(pending, 0, pending.Length);
                if (seed != null) system.Array.Clear(seed, 0, seed.Length);
            }
        }

        ~Ssl3Prf()
        {
            Dispose();
        }

        private system.Byte[] secret;
        private system.Byte[] pending;
        private system.Byte[] seed;
        private system.Boolean disposed;
        private cryptography.MD5 md5;
        private cryptography.SHA1 sha1;
        private system.Int32 iteration;
    }
}
