namespace HmacHashing
{
    using System;
		using System.Security;
    using System.Security.Cryptography;
    using EnterpriseDT.Mentalis.Security.Ssl;

    /// <summary>
    /// Keyed hash algorithm that mixes a secret key into the hash using inner and outer padding.
    /// </summary>
    internal sealed class HmacHash : KeyedHashAlgorithm
    {
  	private HashAlgorithm mHash;
  	// Number of padding bytes: 48 for MD5 and 40 for SHA1.
  	private int mPadLength;
  	
        /// <summary>
        /// Constructs a new HmacHash object.
        /// </summary>
        /// <param name="hash">The <see cref="HashType"/> value that indicates the hash algorithm to use.</param>
        public HmacHash(HashType hash) : this(hash, CreateRandomKey(hash))
        {
        }

        // Random key sized to the digest: 16 bytes for MD5 and 20 for SHA1.
        private static byte[] CreateRandomKey(HashType hash)
        {
            byte[] key = new byte[hash == HashType.MD5 ? 16 : 20];
            new RNGCryptoServiceProvider().GetBytes(key);
            return key;
        }
		
	/// <summary>
	/// Constructs a new HmacHash object.
	/// </summary>
	/// <param name="hash">The <see cref="HashType"/> value that indicates the hash algorithm to use.</param>
	/// <param name="key">The secret key.</param>
        public HmacHash(HashType hash, byte[] key) {
					if (key == null) {
						throw new ArgumentNullException();
					}
					// Any value other than MD5 selects SHA1.
					if (hash == HashType.MD5) {
						mHash = new MD5CryptoServiceProvider();
						mPadLength = 48;
					} else {
						mHash = new SHA1CryptoServiceProvider();
						mPadLength = 40;
					}
					// The key is copied, so later changes to the caller's array do not alter it.
					KeyValue = (byte [])key.Clone();
					// Initialize the hash
					this.Initialize();
				}

				/// <summary>
				/// Constructs a new HmacHash object that uses the given hasher object.
				/// </summary>
				/// <param name="hash">The <see cref="HashType"/> value that indicates the hash algorithm to use.</param>
				/// <param name="prov">The hasher object to use.</param>
				/// <param name="key">The secret key.</param>
		public HmacHash(HashType hash, HashAlgorithm prov, byte[] key) {
					if (key == null) {
						throw new ArgumentNullException();
					}

					// Here hash only chooses the pad length; the digest itself comes from prov,
					// which is used as given and not reinitialized.
					if (hash == HashType.MD5) {
						mPadLength = 48;
					} else {
						mPadLength = 40;
					}

					mHash = prov;
					KeyValue = (byte [])key.Clone();
		}

		/// <summary>
		/// Initializes the hash algorithm by calling the Initialize method of the internal hasher algorithm. This method also reinitializes
		/// the state of the HmacHash object.
		/// </summary>
		public override void Initialize() {
			mHash.Initialize();
			// Resetting State also lets Key be assigned again before the next computation.
			State = 0;
		}
		
		/// <summary>
		/// Routes data written to the object into the hash algorithm for computing the hash.
		/// This method repsents the core of the work done in implementing the keyed hash.
		/// </summary>
		/// <param name="rgb">The input for which to compute the hash code.</param>
		/// <param name="ibStart">The offset into the byte array from which to begin using data.</param>
		/// <param name="cbSize">The number of bytes in the byte array to use as data.</param>
		protected override void HashCore(byte[] rgb, int ibStart, int cbSize) {
			// TransformBlock copies the input to the output buffer, so passing rgb as both leaves
			// the caller's data unchanged.
			mHash.TransformBlock(rgb, ibStart, cbSize, rgb, ibStart);
		}
		
		/// <summary>
		/// Finalizes the hash computation after the last data is processed by the cryptographic stream object.
		/// </summary>
		/// <returns>The computed hash code.</returns>
		protected override byte[] HashFinal() {
			byte[] hash;
			int i;
			
			// The inner pass hashes the data already fed through HashCore, then the key, then the
			// 0x36 padding. For SHA1 that is SHA1(data || key || 40 x 0x36).
			mHash.TransformBlock(KeyValue, 0, KeyValue.Length, KeyValue, 0);
			byte[] padding = new byte[mPadLength];
			for (i = 0; i < padding.Length; i++) {
				padding[i] = 0x36;
			}
			mHash.TransformFinalBlock(padding, 0, padding.Length);
			// Keep the inner result before the hasher is reused for the outer pass.
			hash = mHash.Hash;
			
			for (i = 0; i < padding.Length; i++) {
				padding[i] = 0x5C;
			}
			// The outer pass starts from a fresh state: SHA1(key || 40 x 0x5C || inner), 20 bytes
			// for SHA1 or 16 for MD5.
			mHash.Initialize();
			mHash.TransformBlock(Key, 0, Key.Length, Key, 0);
			mHash.TransformBlock(padding, 0, padding.Length, padding, 0);
			mHash.TransformFinalBlock(hash, 0, hash.Length);
			return mHash.Hash;
		}
		
		/// <summary>
		/// Retrieves the size of the resulting hash value, in bits.
		/// </summary>
		/// <value>The size of the resulting hash value, in bits.</value>
		public override int HashSize {
					get {
						// This is 128 bits for MD5 and 160 for SHA1.
						return mHash.HashSize;
					}
		}
	}
}
