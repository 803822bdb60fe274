/*
 * Computes a keyed MAC of the form hash(key + opad + hash(key + ipad + data)) over MD5 or SHA-1,
 * where the pads are runs of 0x36 and 0x5C rather than XORs with the key. The constructor picks
 * the algorithm and pad length and copies the key. HashCore feeds the key and ipad before the
 * first data block of a message, and HashFinal closes the inner hash and then runs the outer one
 * on the same hash object. The hashing flag marks disposal: once it is set, Initialize, HashCore
 * and HashFinal throw ObjectDisposedException.
 */
using System;
using System.Security.Cryptography;
using Microsoft.Win32.SafeHandles;
namespace Ssl3MacHashing
{
	internal sealed class HMAC : KeyedHashAlgorithm
	{
		#region Instance fields

		private HashAlgorithm hashAlgorithm;
		private bool inner;
		private bool hashing;
	    private int blockSize;

		#endregion Instance fields

		#region Constructor

		public HMAC(HashAlgorithmTypes.HashAlgorithmType hash) : this(hash, new byte[0])
		{

		}

		public HMAC(HashAlgorithmTypes.HashAlgorithmType hash, byte[] rgbKey)
		{
            
			// A null key is refused; the one-argument constructor passes an empty array instead.
			if(rgbKey == null)
				throw new ArgumentNullException();

			// Create the hash algorithm
			if(hash == HashAlgorithmTypes.HashAlgorithmType.MD5)
			{
#pragma warning disable 618
				hashAlgorithm = new System.Security.Cryptography.MD5CryptoServiceProvider();
#pragma warning restore 618
				// The pad length is 48 bytes with MD5 and 40 with SHA-1, so under MD5 the inner
				// input starts with key + 48 bytes of 0x36.
				blockSize = 48;
			}
			else
			{
#pragma warning disable 618
				hashAlgorithm = new System.Security.Cryptography.SHA1CryptoServiceProvider();
#pragma warning restore 618
				blockSize = 40;
			}

			// Save key
			KeyValue = (byte[])rgbKey.Clone();

			// Initialize
			hashing = false;
			// The key was cloned above, so later changes to the caller's array do not alter it;
			// Initialize clears inner so the first HashCore call starts a fresh message.
			this.Initialize();
		}

		static HMAC()
		{
		}
		#endregion Constructor

		#region IKeyedHashAlgorithm Members

		public override void Initialize()
		{
			// Sanity check
			if(hashing)
				throw new ObjectDisposedException(this.GetType().FullName);

			// Reinitialize hash
			hashAlgorithm.Initialize();
			
			// Reset
			inner   = false;
			this.State = 0;
		}

		protected override void HashCore(byte[] rgb, int ib, int cb)
		{
			// Sanity check
			if(hashing)
				throw new ObjectDisposedException(this.GetType().FullName);

			// Start the hash?
			if(!inner)
			{
				// Ensure key data present
				hashAlgorithm.TransformBlock(KeyValue, 0, KeyValue.Length, KeyValue, 0);

				// Add ipad
				byte[] ipad = new byte[blockSize];
				for (int i = 0; i < ipad.Length; i++)
				{
					ipad[i] = 0x36;
				}
				hashAlgorithm.TransformBlock(ipad, 0, ipad.Length, ipad, 0);

				// Start data hash
				inner = true;
			}
                
			// Hash block
			hashAlgorithm.TransformBlock(rgb, ib, cb, rgb, ib);

		}

		/// <summary>
		/// The inner digest is saved before Initialize wipes the state, then hashed last in the
		/// outer input key + opad + digest; clearing inner makes the next message begin again with
		/// the key and ipad.
		/// </summary>
		protected override byte[] HashFinal()
		{
			// Sanity check
			if(hashing)
				throw new ObjectDisposedException(this.GetType().FullName);

			// Finalize data
            hashAlgorithm.TransformFinalBlock(new byte[] {}, 0, 0);
			
			// Save hash
			byte[] hash = hashAlgorithm.Hash;

			// Generate opad
			byte[] opad = new byte[blockSize];
			for (int i = 0; i < opad.Length; i++)
			{
				opad[i] = 0x5c;
			}

			// Reinitialize hash
			hashAlgorithm.Initialize();

			// Ensure key data present
			hashAlgorithm.TransformBlock(KeyValue, 0, KeyValue.Length, KeyValue, 0);

			// Add data
			hashAlgorithm.TransformBlock(opad, 0, opad.Length, opad, 0);

			// Add previous hash
			hashAlgorithm.TransformFinalBlock(hash, 0, hash.Length);

			// Reset hash state
			inner = false;

			// Return computed hash
			return hashAlgorithm.Hash;
		}

        public override int HashSize
        {
            // Matches the underlying algorithm: 128 bits for MD5, 160 for SHA-1.
            get { return hashAlgorithm.HashSize; }
        }

        #endregion IKeyedHashAlgorithm Members

        #region Protected

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            // Setting hashing after base disposal makes later hash calls throw
            // ObjectDisposedException; any exception from SuppressFinalize is ignored.
            hashing = true;
            hashAlgorithm.Clear();
            try { System.GC.SuppressFinalize(this); }
            catch { }
        }

        ~HMAC()
        {
            // hashAlgorithm is null when the constructor threw on a null key, hence the check.
            if (hashAlgorithm != null)
                hashAlgorithm.Clear();
        }

        #endregion
	}
}
