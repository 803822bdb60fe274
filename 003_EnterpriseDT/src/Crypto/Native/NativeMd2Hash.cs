/*
 * Computes a 16-byte digest through a native crypto API. The constructor gets a provider handle
 * and creates a native hash object, HashCore feeds each block to it, and HashFinal reads the value
 * back. Initialize replaces the hash object; after Dispose every operation throws
 * ObjectDisposedException.
 */
using System;
using System.Security.Cryptography;
using fuOy9FBw4lVBZT1sCOk;
using KRNsivb4QZKuTOpRL9G;
using SZ7uobgxTWRugwtTReg;

namespace Crypto.Native
{
	internal sealed class NativeMd2Hash : HashAlgorithmBase
	{
		private int providerHandle;

		private int hashHandle;

		private bool disposed;

		public NativeMd2Hash()
		{
			providerHandle = CryptoProviderFactory.GetProviderHandle();
			Initialize();
			disposed = false;
		}

		public override void Initialize()
		{
			if (disposed)
			{
				throw new ObjectDisposedException(GetType().FullName);
			}
			// An earlier native hash object is destroyed before a new one is made, so
			// reinitialising drops data already hashed instead of keeping the old handle open.
			if (hashHandle != 0)
			{
				NativeCryptoApi.DestroyHash(hashHandle);
			}
			NativeCryptoApi.CreateHash(providerHandle, 32769, 0, 0, out hashHandle);
		}

		protected override void HashCore(byte[] data, int offset, int count)
		{
			if (disposed)
			{
				throw new ObjectDisposedException(GetType().FullName);
			}
			// The slice is copied into its own array because the native call takes an array and a
			// length but no offset.
			byte[] array = new byte[count];
			Buffer.BlockCopy(data, offset, array, 0, count);
			if (NativeCryptoApi.HashData(hashHandle, array, array.Length, 0) == 0)
			{
				throw new CryptographicException("The data could not be hashed.");
			}
		}

		protected override byte[] HashFinal()
		{
			if (disposed)
			{
				throw new ObjectDisposedException(GetType().FullName);
			}
			byte[] hash = new byte[16];
			int dataLength = hash.Length;
			if (NativeCryptoApi.GetHashParam(hashHandle, 2, hash, ref dataLength, 0) == 0)
			{
				throw new CryptographicException("The hash value could not be read.");
			}
			return hash;
		}

		protected override void Dispose(bool disposing)
		{
			if (!disposed)
			{
				if (hashHandle != 0)
				{
					NativeCryptoApi.DestroyHash(hashHandle);
					hashHandle = 0;
				}
				try
				{
					GC.SuppressFinalize(this);
				}
				catch
				{
				}
				disposed = true;
			}
		}

		~NativeMd2Hash()
		{
			Clear();
		}
	}
}
